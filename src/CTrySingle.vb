' Keeps one lazily created shared instance and a shared running total. Increment adds k to the
' total and GetCounter returns it; because XCounter is Shared, every caller sees the same total.
Namespace ClassLibrary1
Friend Class CTrySingle

#Region "members"
    Private Shared FInstance As CTrySingle = Nothing
    Private Shared XCounter As Integer = 0
#End Region

#Region "properties"
    Public Shared ReadOnly Property Instance() As CTrySingle
        Get
            If FInstance Is Nothing Then
                FInstance = New CTrySingle()
            End If

            Return FInstance
        End Get
    End Property
#End Region

#Region "public methods"
    Private Sub New()
    End Sub
    Public Sub Increment(ByVal k As Integer)
        XCounter = XCounter + k
    End Sub
    Public Function GetCounter() As Integer
        GetCounter = XCounter
    End Function
#End Region

End Class
End Namespace
