' Creates a GUID with CoCreateGuid and formats it as text. GetGUID turns the fields into 32
' uppercase hex digits, padding each field to twice its byte size. The other functions add hyphens
' in groups of 8, 4, 4, 4 and 12, then braces.
Option Strict On
Option Explicit On 
Imports rr.Libraries.General
Namespace ClassLibrary1
<System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
Public Module lib_GetGuid

    Public Function GetGUIDWithHyphensAndBraces() As String
        Dim s As String
        s = GetGUIDWithHyphens()
        s = "{" & s & "}"
        GetGUIDWithHyphensAndBraces = s
    End Function

    Public Function GetGUIDWithHyphens() As String

        Dim s As String
        s = GetGUID()
        GetGUIDWithHyphens = _
          Left(s, 8) & "-" & _
            Mid(s, 9, 4) & "-" & _
            Mid(s, 13, 4) & "-" & _
            Mid(s, 17, 4) & "-" & _
            Mid(s, 21)
    End Function

    Public Function GetGUID() As String
        Dim a As Integer
        Dim GuidObj As GUID, strPart1 As String, strPart2 As String
        Dim strPart3 As String, strPart4 As String, I As Integer
        Dim intLen As Integer

        On Error GoTo MyErrLbl

        Dim lngResult As Integer 'was long
        lngResult = CoCreateGuid(GuidObj)

        ' A non-zero result leaves the return value Nothing. An error shows a message box and
        ' returns "00000000" instead.
        If lngResult = S_OK Then
            strPart1 = Hex(GuidObj.Data1)
            intLen = Len(strPart1)
            ' Len of a numeric variable is its byte size: 4 for Data1 and 2 for each Short. So the
            ' fields pad to 8 and 4 digits, and Data2 = &H1A gives "00" & "1A" = "001A".
            a = Len(GuidObj.Data1)
            strPart1 = LeadingZeros((2 * a), intLen) & strPart1

            ' A negative Short still gives four digits, such as "FFFE", so its padding is empty.
            strPart2 = Hex(GuidObj.Data2)
            intLen = Len(strPart2)
            a = Len(GuidObj.Data2)
            strPart2 = LeadingZeros((2 * a), intLen) & Trim(strPart2)

            strPart3 = Hex(GuidObj.Data3)
            intLen = Len(strPart3)
            a = Len(GuidObj.Data3)
            strPart3 = LeadingZeros((2 * a), intLen) & Trim(strPart3)
            GetGUID = strPart1 & strPart2 & strPart3

            ' Each of the eight bytes becomes two digits, so 5 becomes "05".
            For I = 0 To 7
                strPart4 = strPart4 & Right("0" & Hex(GuidObj.Data4(I)), 2)
            Next I
            GetGUID = GetGUID & strPart4
            Exit Function
        Else
            Exit Function
        End If

MyErrLbl:
        MsgBox("Error " & Str(Err.Number) & ": " & _
                    ErrorToString$(Err.Number))
        GetGUID = "00000000"

    End Function

    Private Function LeadingZeros(ByVal ExpectedLen As Integer, _
        ByVal ActualLen As Integer) As String
        Dim Qty As Integer
        Qty = ExpectedLen - ActualLen
        LeadingZeros = New String("0"c, Qty)
    End Function

    Public Declare Function CoCreateGuid Lib "OLE32.DLL" (ByRef pGuid As GUID) As Integer
    Public Const S_OK As Integer = 0

    ''' <summary>
    ''' A 4-byte field, two 2-byte fields and an 8-byte array, kept inline by MarshalAs.
    ''' </summary>
    Public Structure GUID
        Dim Data1 As Integer
        Dim Data2 As Short
        Dim Data3 As Short
        <VBFixedArray(7), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Dim Data4() As Byte
        Public Sub Initialize()
            ReDim Data4(7)
        End Sub
    End Structure

End Module
End Namespace
