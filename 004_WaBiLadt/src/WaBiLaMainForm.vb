' Declares an empty public class; Option Explicit requires every variable to be declared.
Option Explicit On

Public Class WaBiLaMainForm

End Class
