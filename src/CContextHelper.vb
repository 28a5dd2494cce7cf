' Maps context IDs to topics of a compiled HTML help file and opens those topics in a help window.
' GetContextIDs must run first: for a name root, it loads a comma-separated .ContextID file from
' the help folder into a dictionary and records the matching .chm path. The lookup and show
' methods then read both. SetParentWindow supplies the owner form for the help window. The shared
' helpers read slash-separated integers from a control's or form's Tag: GetOriginalTag returns
' field 0, GetHelpID field 1 and GetWhatsThisContextID field 2.
Option Compare Text
Option Strict On
Option Explicit On
Imports rr.XR 
Imports rr.Libraries.General

Namespace ClassLibrary1
<System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
Public Class CContextHelper

    ''' <summary>
    ''' Root name of the loaded help files. "" means none is loaded, which HaveHelpFile reports as
    ''' False.
    ''' </summary>
    Private m_NameRoot As String
    Private m_chmFileName As String
    Private m_ParentWindow As Integer
    Private m_ParentForm As System.Windows.Forms.Form

    Private bMainWindowUsed As Boolean

    ''' <summary>
    ''' Maps each context ID to a topic base name, filled from the .ContextID file. StringDictionary
    ''' keys are case-insensitive, and Add throws on a duplicate key, which ends the read through
    ''' the Catch.
    ''' </summary>
    Private colContextID As System.Collections.Specialized.StringDictionary

    Private Declare Sub Sleep Lib "kernel32" (ByVal dwMilliseconds As Integer)

    Private Declare Function IsWindow Lib "user32" (ByVal hWnd As Integer) As Integer

    Private Declare Function SendMessage_Long Lib "user32" Alias "SendMessageA" _
    (ByVal hWnd As Integer, _
    ByVal wMsg As Integer, _
    ByVal wParam As Integer, _
    ByRef lParam As Integer) As Integer

    ''' <summary>
    ''' Reloads only when the root differs from the current one. Under Option Compare Text that test
    ''' ignores case, so "Demo" after "demo" keeps the loaded dictionary. An empty root, or the
    ''' literal name tested beside it, gives an empty dictionary and no root.
    ''' </summary>
    Public Sub GetContextIDs(ByVal xNameRoot As String)
        Dim S1 As String, S2 As String
        Dim NChars As Integer
        Dim fh As Integer
        Dim LineFromFile As String
        If xNameRoot = m_NameRoot Then
            'nothing
        Else
            colContextID = New System.Collections.Specialized.StringDictionary
            If xNameRoot = "" Or xNameRoot = "AmosApps" Then
                m_NameRoot = ""
            Else
                m_NameRoot = xNameRoot

                m_chmFileName = GetPaths.GetHelpPath & m_NameRoot & ".chm"

                fh = FreeFile()
                Try
                    FileOpen(fh, GetPaths.GetHelpPath & m_NameRoot & ".ContextID", OpenMode.Input, OpenAccess.Read, OpenShare.Shared)

                    Do While Not EOF(fh)
                        LineFromFile = LineInput(fh)
                        ' Each line is split at its first comma, so "1001,intro" gives key "1001"
                        ' and value "intro", and "a,b,c" gives key "a" and value "b,c". A line
                        ' with no comma makes Left get length -1, which throws.
                        NChars = InStr(LineFromFile, ",")
                        S1 = Left(LineFromFile, NChars - 1)
                        S2 = Mid(LineFromFile, NChars + 1)
                        colContextID.Add(S1, S2)
                    Loop
                Catch
                    ' No root is kept after a failed read, so the next call reads the file again.
                    m_NameRoot = ""
                    Throw
                Finally
                    ' Runs on success and on failure, so the FreeFile handle is closed before any
                    ' exception leaves the method.
                    FileClose(fh)
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds "ms-its:" &amp; the .chm path &amp; "::\intro.htm" for a value "intro". An unknown
    ''' ID, or Nothing from the lookup (equal to "" under Option Compare Text), leaves the result
    ''' Nothing.
    ''' </summary>
    Public Function msitsNameFromContextID(ByVal sContextID As String) As String
        Dim t1 As String

        t1 = HtmFileNameFromContextID(sContextID)
        If t1 = "" Then
            'do nothing
        Else
            msitsNameFromContextID = "ms-its:" & m_chmFileName & "::\" & t1
        End If
    End Function

    Public Function HtmFileNameFromContextID(ByVal sContextID As String) As String
        ' An ID that is not in the dictionary returns "". Any error, such as calling before
        ' GetContextIDs has created the dictionary, returns Nothing.
        On Error GoTo L0

        ' The dictionary holds base names only. ".htm" is appended here, so "intro" becomes
        ' "intro.htm".
        HtmFileNameFromContextID = If(colContextID.ContainsKey(sContextID), colContextID.Item(sContextID) & ".htm", "")
L0:
    End Function

    ''' <summary>
    ''' An empty chmFileName falls back to the .chm recorded by GetContextIDs. The topic name goes
    ''' to Help.ShowHelp as its keyword argument, with the form from SetParentWindow as owner.
    ''' </summary>
    Public Sub ShowByFileName(ByVal HtmFileName As String, Optional ByVal chmFileName As String = "")
        Dim t1 As String

        t1 = chmFileName
        If t1 = "" Then
            t1 = m_chmFileName
        End If

        Windows.Forms.Help.ShowHelp(m_ParentForm, t1, HtmFileName)

        bMainWindowUsed = True
    End Sub
    ''' <summary>
    ''' Unknown IDs, and lookups that failed, return without opening any window.
    ''' </summary>
    Public Sub ShowByContextID(ByVal sContextID As String, Optional ByVal chmFileName As String = "")
        Dim s3 As String

        s3 = HtmFileNameFromContextID(sContextID)
        If s3 = "" Then
            'do nothing
            Return
        Else
            ShowByFileName(s3, chmFileName)
        End If

    End Sub

    ''' <summary>
    ''' Opens the topic exactly as ShowByContextID does.
    ''' </summary>
    Public Sub PopupByContextID(ByVal sContextID As String, Optional ByVal chmFileName As String = "")

        ShowByContextID(sContextID, chmFileName)

    End Sub

    Public Sub ShowContents()
        ' The help file alone opens at its contents; Mono does nothing for a HelpNavigator.
        Windows.Forms.Help.ShowHelp(m_ParentForm, m_chmFileName)

        bMainWindowUsed = True
    End Sub

    ''' <summary>
    ''' Only f is used by the help calls in this class; X is just stored.
    ''' </summary>
    Public Sub SetParentWindow(ByVal X As Integer, ByVal f As System.Windows.Forms.Form)
        m_ParentWindow = X
        m_ParentForm = f
    End Sub

    Private Sub Class_Initialize_Renamed()
        m_ParentWindow = 0
        m_NameRoot = ""
        TestComplete.WrapAddVBClient()
    End Sub
    ''' <summary>
    ''' Starts with no root, so HaveHelpFile is False until GetContextIDs loads one.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    Public Function HaveHelpFile() As Boolean
        HaveHelpFile = Not (m_NameRoot = "")
    End Function

    Private Sub TrackHwnd(ByVal hWnd As Integer)

    End Sub
    ''' <summary>
    ''' A form that fails the cast, or Nothing, makes the call throw, and both cases return Nothing.
    ''' </summary>
    Public Shared Function TooltipProviderFromForm(ByVal f As System.Windows.Forms.Form) As Windows.Forms.ToolTip

        Try
            TooltipProviderFromForm = CType(f, rr.AmosForm).GetTooltipProvider
        Catch ex As Exception
            TooltipProviderFromForm = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Example: a Tag of "5/1200/30" gives 5 here, 1200 from GetHelpID and 30 from
    ''' GetWhatsThisContextID.
    ''' </summary>
    Public Shared Function GetOriginalTag(ByVal x As System.Windows.Forms.Control) As Integer
        GetOriginalTag = SplitIntegerFromTag(x, 0)
    End Function

    Public Shared Function GetHelpID(ByVal x As System.Windows.Forms.Control) As Integer
        GetHelpID = SplitIntegerFromTag(x, 1)
    End Function

    Public Shared Function GetWhatsThisContextID(ByVal x As System.Windows.Forms.Control) As Integer
        GetWhatsThisContextID = SplitIntegerFromTag(x, 2)
    End Function

    ''' <summary>
    ''' Form arguments bind to these overloads because Form derives from Control. They return the
    ''' same results.
    ''' </summary>
    Public Shared Function GetOriginalTag(ByVal x As System.Windows.Forms.Form) As Integer
        GetOriginalTag = SplitIntegerFromTag(x, 0)
    End Function

    Public Shared Function GetHelpID(ByVal x As System.Windows.Forms.Form) As Integer
        GetHelpID = SplitIntegerFromTag(x, 1)
    End Function

    Public Shared Function GetWhatsThisContextID(ByVal x As System.Windows.Forms.Form) As Integer
        GetWhatsThisContextID = SplitIntegerFromTag(x, 2)
    End Function

    ''' <summary>
    ''' Only a String Tag is parsed. A Nothing or non-string Tag gives 0.
    ''' </summary>
    Private Shared Function SplitIntegerFromTag(ByVal x As System.Windows.Forms.Control, ByVal i As Integer) As Integer
        SplitIntegerFromTag = 0
        Try
            If Not x.Tag Is Nothing _
            AndAlso x.Tag.GetType.Name = "String" Then
                SplitIntegerFromTag = SplitIntegerFromString(CStr(x.Tag), i)
            End If

        Catch ex As Exception

        End Try

    End Function
    Private Shared Function SplitIntegerFromTag(ByVal x As System.Windows.Forms.Form, ByVal i As Integer) As Integer
        SplitIntegerFromTag = 0
        Try
            ' A Nothing Tag throws here, and the Catch returns 0, matching the Control overload.
            If x.Tag.GetType.Name = "String" Then
                SplitIntegerFromTag = SplitIntegerFromString(CStr(x.Tag), i)
            End If

        Catch ex As Exception

        End Try

    End Function
    Public Shared Function SplitIntegerFromObject(ByVal x As Object, ByVal i As Integer) As Integer
        SplitIntegerFromObject = 0
        Try
            If x.GetType.Name = "String" Then
                SplitIntegerFromObject = SplitIntegerFromString(CStr(x), i)
            End If

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' A missing field (index 2 of "5/1200"), an empty field ("5//30" at index 1) or text that CInt
    ''' cannot convert all give 0.
    ''' </summary>
    Private Shared Function SplitIntegerFromString(ByVal s As String, ByVal i As Integer) As Integer
        SplitIntegerFromString = 0
        Try
            Dim u As String
            u = Split(s, "/")(i)
            If Not u = "" Then
                SplitIntegerFromString = CInt(u)
            End If
        Catch ex As Exception

        End Try
    End Function

End Class
End Namespace
