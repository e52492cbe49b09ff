''' <summary>
''' Public class whose declaration here adds no fields, properties or methods.
''' </summary>
Public Class ParameterEingabe

End Class
