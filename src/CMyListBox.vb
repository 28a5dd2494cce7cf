Option Strict On
Option Explicit On 

Imports System.Windows.Forms.ListBox

Namespace ClassLibrary1
'CMyListBox: class interface for a listbox
Public Class CMyListBox
    ' Define the event name, the delegate, and the event raised.
    Public Event Change() ' form event raised when user makes a selection
    Private WithEvents theListBox As Windows.Forms.ListBox
    ''' <summary>
    ''' This is Shared across all wrappers. Until it is set True, no wrapper raises Change.
    ''' </summary>
    Public Shared FormIsLoaded As Boolean
    ''' <summary>
    ''' True while this wrapper changes the list itself, so the SelectedIndexChanged handler does
    ''' not raise Change.
    ''' </summary>
    Private ignoreIndexChange As Boolean

    Public Sub New(ByVal aListBox As Windows.Forms.ListBox)
        MyBase.New()
        theListBox = aListBox
        ignoreIndexChange = False
    End Sub

    Public ReadOnly Property Text() As String
        Get
            Return theListBox.Text
        End Get
    End Property

    Public Property SelectedIndex() As Integer
        Get
            Return theListBox.SelectedIndex
        End Get
        Set(ByVal Value As Integer)
            Dim OldSelectedIndex As Integer
            OldSelectedIndex = theListBox.SelectedIndex
            ' The handler is silenced here, and Change is raised below instead. That happens only
            ' when a previous selection existed and the index actually moved, so a first selection
            ' from -1 raises nothing.
            ignoreIndexChange = True
            Try
                theListBox.SelectedIndex = Value
            Catch ex As Exception
                ' if an exception occurred, then raise the error message
                GEHandler(ex)
            Finally
                If OldSelectedIndex <> -1 AndAlso OldSelectedIndex <> Value AndAlso FormIsLoaded Then
                    RaiseEvent Change()
                End If

                ignoreIndexChange = False
            End Try
        End Set
    End Property
    Public Sub SetSelectedIndex(ByVal newSelectedIndex As Integer, ByVal raiseAnEvent As Boolean)
        ' With raiseAnEvent True, the handler raises Change as it would for a user selection. It
        ' still needs FormIsLoaded and a real index change.
        If Not raiseAnEvent Then ignoreIndexChange = True
        Try
            theListBox.SelectedIndex = newSelectedIndex
        Catch ex As Exception
            ' if an exception occurred, then raise the error message
            GEHandler(ex)
        Finally
            ignoreIndexChange = False
        End Try
    End Sub

    Public Property AllowDrop() As Boolean
        Get
            Return theListBox.AllowDrop
        End Get
        Set(ByVal Value As Boolean)
            theListBox.AllowDrop = Value
        End Set
    End Property

    Public Property BackColor() As System.Drawing.Color
        Get
            Return theListBox.BackColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            theListBox.BackColor = Value
        End Set
    End Property

    Public Property Enabled() As Boolean
        Get
            Return theListBox.Enabled
        End Get
        Set(ByVal Value As Boolean)
            theListBox.Enabled = Value
        End Set
    End Property

    Public Property Height() As Integer
        Get
            Return theListBox.Height
        End Get
        Set(ByVal Value As Integer)
            theListBox.Height = Value
        End Set
    End Property

    Public Function ItemString(ByVal i As Integer) As String
        ItemString = CStr(theListBox.Items.Item(i))
    End Function
    Public Function ItemsCount() As Integer
        ItemsCount = theListBox.Items.Count
    End Function


    Private Sub theListBox_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles theListBox.SelectedIndexChanged
        ' Static locals in an instance method are kept per instance. The tracked index is updated
        ' before the loaded and ignore checks. Suppressed changes are therefore still recorded,
        ' and a later notification for the same index is dropped.
        Static OldSelectedIndex As Integer = -1

        If theListBox.SelectedIndex = OldSelectedIndex Then Exit Sub
        OldSelectedIndex = theListBox.SelectedIndex
        Try
            If Not FormIsLoaded Then Exit Sub
            If ignoreIndexChange Then Exit Sub

            RaiseEvent Change()
        Catch ex As Exception
            GEHandler(ex)
        End Try
    End Sub

    Public ReadOnly Property underlyingControl() As Windows.Forms.ListBox
        Get
            underlyingControl = theListBox
        End Get
    End Property


    ' these methods set the ignoreIndexChange flag while they are changing the 
    ' listbox.

    Public Sub ItemsAdd(ByVal item As String)
        ignoreIndexChange = True ' to avoid triggering the event code
        Try
            theListBox.Items.Add(item)
        Catch ex As Exception
            ' if an exception occurred, then raise the error message
            GEHandler(ex)
        End Try
        ignoreIndexChange = False
    End Sub

    Public Sub ItemsClear()
        ignoreIndexChange = True ' to avoid triggering the event code
        Try
            theListBox.Items.Clear()
        Catch ex As Exception
            ' if an exception occurred, then raise the error message
            GEHandler(ex)
        End Try
        ignoreIndexChange = False
    End Sub

    Public Sub ItemsRemoveAt(ByVal index As Integer)
        ' Removing an item can move or clear the selection. The handler still records the new
        ' index while the flag is set, so the change is not reported later.
        ignoreIndexChange = True ' to avoid triggering the event code
        Try
            theListBox.Items.RemoveAt(index)
        Catch ex As Exception
            ' if an exception occurred, then raise the error message
            GEHandler(ex)
        End Try
        ignoreIndexChange = False
    End Sub

    Public Sub SetItem(ByVal index As Integer, ByVal s As String)
        ignoreIndexChange = True ' to avoid triggering the event code
        Try
            theListBox.Items.Item(index) = s
        Catch ex As Exception
            ' if an exception occurred, then raise the error message
            GEHandler(ex)
        End Try
        ignoreIndexChange = False
    End Sub

    Public Sub SetSelected(ByVal index As Integer, ByVal value As Boolean)
        ignoreIndexChange = True ' to avoid triggering the event code
        Try
            theListBox.SetSelected(index, value)
        Catch ex As Exception
            ' if an exception occurred, then raise the error message
            GEHandler(ex)
        End Try
        ignoreIndexChange = False
    End Sub
End Class
End Namespace
