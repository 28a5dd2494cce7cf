' Stand-in for the hook of an outside test-automation tool (TestComplete), which is not on these
' machines. Nothing here records or drives the program: it only lets its callers run.
Option Strict On
Option Explicit On

Public Class TestComplete

    Public Shared Sub WrapAddVBClient()
    End Sub

End Class
