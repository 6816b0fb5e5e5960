// Stand-in for the application object of the batch-calculation library; the GUI creates it and calls nothing on it.
namespace expliciet_und_implizit1
{
    public class stapelberechnung
    {
    }
}
