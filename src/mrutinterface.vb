' Provides typed wrappers over the non-generic collection bases: a string-keyed integer
' dictionary, a list of integers, and lists of Forms and of Controls. Each wrapper stores objects
' and casts them back to its element type on read. MRegional holds language id constants and a
' function that returns a fixed value.
Option Strict On
Option Explicit On
Imports MSXML2
Imports VB = Microsoft.VisualBasic
Imports System.Collections
Imports System.Threading.Thread
Imports System.Math
Imports System.Windows.Forms
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports Microsoft.VisualBasic.Compatibility.Data
Namespace ClassLibrary1
<System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> Public Class IntegerDictionary : Inherits System.Collections.DictionaryBase

    Public Sub Add(ByVal key As String, ByVal intValue As Integer)
        ' Dictionary.Add throws on a duplicate key, whereas the item setter adds a new key or
        ' replaces an existing value.
        Dictionary.Add(key, intValue)
    End Sub

    Default Public Property item(ByVal key As String) As Integer
        Get
            ' A missing key yields Nothing from the underlying Hashtable, and CType turns that
            ' into 0, so absent keys read as 0.
            Return CType(Dictionary.Item(key), Integer)
        End Get
        Set(ByVal Value As Integer)
            Dictionary.Item(key) = Value
        End Set
    End Property

End Class 'IntegerDictionary
<System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> Public Class IntegerCollection : Inherits System.Collections.CollectionBase

    Public Sub Add(ByVal i As Integer)
        List.Add(i)
    End Sub
    Public Sub Remove(ByVal Index As Integer)
        ' Checks the index explicitly so a bad index raises IndexOutOfRangeException. For example,
        ' with a Count of 3, an Index of 3 throws.
        If (Index > Count - 1 Or Index < 0) Then
            Throw New IndexOutOfRangeException()
        Else
            List.RemoveAt(Index)
        End If
    End Sub
    Default ReadOnly Property item(ByVal Index As Integer) As Integer
        Get
            Return CType(List.Item(Index), Integer)
        End Get
    End Property

End Class ' IntegerCollection
<System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> Public Class FormsCollection : Inherits System.Collections.CollectionBase
    Public Sub Add(ByVal f As Form)
        ' Going through InnerList skips the CollectionBase validation hooks; none are overridden
        ' here.
        Me.InnerList.Add(f)
    End Sub
    Public Sub Remove(ByVal f As Form)
        ' InnerList.Remove drops the first matching form and does nothing if the form is absent.
        Me.InnerList.Remove(f)
    End Sub

    Default ReadOnly Property item(ByVal Index As Integer) As Form
        Get
            Return CType(Me.List.Item(Index), Form)
        End Get
    End Property
End Class
<System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> Public Class MyControlCollection : Inherits System.Collections.CollectionBase
    Public Sub Add(ByVal c As Control)
        Me.InnerList.Add(c)
    End Sub
    Public Sub Remove(ByVal c As Control)
        Me.InnerList.Remove(c)
    End Sub
    Default ReadOnly Property item(ByVal Index As Integer) As Control
        Get
            Return CType(Me.List.Item(Index), Control)
        End Get
    End Property
End Class
<System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> Public Class MRegional
    Public Const LANGID_JAPANESE As Integer = 17
    Public Const LANGID_ENGLISH As Integer = 9
    Public Const LANGID_GERMAN As Integer = 7

    ''' <summary>
    ''' Returns 201 for every x; the argument is ignored.
    ''' </summary>
    Public Shared Function ZenraraDhx(ByVal x As Integer) As Integer
        ZenraraDhx = 201
    End Function

End Class
End Namespace
