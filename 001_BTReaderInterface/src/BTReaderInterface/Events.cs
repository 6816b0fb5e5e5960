/*
 * Declares two event delegate types, each taking a sender and a reader event-argument object.
 */
namespace BTReaderInterface
{
    public delegate void StatusMessageEventHandler(object sender, ReaderStatusChangedArgs e);
    public delegate void ValueChangedEventHandler(object sender, ReaderValueChangedArgs e);
}
