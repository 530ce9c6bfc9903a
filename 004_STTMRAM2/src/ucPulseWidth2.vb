''' <summary>
''' Declares a public class whose declaration adds no fields, methods or behavior.
''' </summary>
Public Class ucPulseWidth2

End Class
