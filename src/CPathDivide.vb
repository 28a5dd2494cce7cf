Option Compare Text

Namespace ClassLibrary1

''' <summary>
''' A CPathDivide object holds path information for a filename. 
''' </summary>
''' <remarks>
''' The purpose of this class is to supply support for code-completion and compile-time
''' type-checking while still providing high performance.  Thus, each property is implemented
''' independently as a Field, so that no looping is required to retrieve the property's
''' value.  Whenever FullPath is changed, the fields are all updated.
''' </remarks>
<System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
Public Class CPathDivide

    Public Sub New(ByVal FullPath As String)
        ReInitialize(FullPath)
    End Sub

    ''' <summary>
    ''' Splits on the last backslash only, so forward slashes stay in the name. For "C:\a\b.c.txt",
    ''' Directory is "C:\a" with no trailing backslash, NameOnly is "b.c" and Extension is "txt".
    ''' </summary>
    Public Sub ReInitialize(ByVal xFullpath As String)
        mFullPath = xFullpath

        Dim backslashLocation As Integer
        Dim NameAndExtension As String

        backslashLocation = InStrRev(xFullpath, "\", , CompareMethod.Text)
        If backslashLocation = 0 Then
            mDirectory = ""
            NameAndExtension = xFullpath
        Else
            mDirectory = Left(xFullpath, backslashLocation - 1)
            NameAndExtension = Mid(xFullpath, backslashLocation + 1)
        End If

        ' NameAndExtension = "abc.def.ghi.jkl"
        Dim periodLocation As Integer
        periodLocation = InStrRev(NameAndExtension, ".", , CompareMethod.Text)
        ' With no period, the whole last part is the name. A leading period, as in ".cfg", gives
        ' an empty name and extension "cfg".
        If periodLocation = 0 Then
            mNameOnly = NameAndExtension
            mExtension = ""
        ElseIf periodLocation = Len(NameAndExtension) Then
            mNameOnly = Left(NameAndExtension, periodLocation - 1)
            mExtension = ""
        Else
            mNameOnly = Left(NameAndExtension, periodLocation - 1)
            mExtension = Mid(NameAndExtension, periodLocation + 1)
        End If
    End Sub


    Private mFullPath As String

    ' *****************************************************************************************************
    '               Properties of the CPathDivide object

    Public ReadOnly Property Directory() As String
        Get
            Return mDirectory
        End Get
    End Property
    Private mDirectory As String

    Public ReadOnly Property NameOnly() As String
        Get
            Return mNameOnly
        End Get
    End Property
    Private mNameOnly As String

    Public ReadOnly Property Extension() As String
        Get
            Return mExtension
        End Get
    End Property
    Private mExtension As String

    Public ReadOnly Property FullPath() As String
        Get
            Return mFullPath
        End Get
    End Property

    Public ReadOnly Property NamePlusExtension() As String
        Get
            ' The period goes in only before an extension.
            If mExtension = "" Then Return mNameOnly
            Return mNameOnly & "." & mExtension
        End Get
    End Property

End Class
End Namespace
