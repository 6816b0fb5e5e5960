''' <summary>
''' Declares an empty public class with no fields, methods or behavior.
''' </summary>
Public Class Info_unsuported_functions

End Class
