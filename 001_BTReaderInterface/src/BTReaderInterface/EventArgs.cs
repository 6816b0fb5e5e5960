using System;

namespace BTReaderInterface
{
    /// <summary>
    /// Arguments of a reader status message (see StatusMessageEventHandler).
    /// </summary>
    public class ReaderStatusChangedArgs : EventArgs
    {
    }

    /// <summary>
    /// Arguments of a changed reader value (see ValueChangedEventHandler).
    /// </summary>
    public class ReaderValueChangedArgs : EventArgs
    {
    }
}
