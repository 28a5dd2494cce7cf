' Calls native graphics.dll routines in a fixed order. Each shown sequence calls DM_Digress1 first
' and then one or more DM_Digress2 calls. The sequences that return a result finish with
' DM_Digress3 through Digress3StringResult, which formats four integers as 32 hex characters.
' TestOneString sends one string and returns lowercase hex. HashOfString first sends HashStart's
' constant strings and returns uppercase hex. The remaining helpers prepare text for the string
' variant.
Option Strict On 
Option Explicit On
Imports rr.math.ziggurat
Imports rr.Libraries.General


Namespace ClassLibrary1
<System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
Public Module Lib_Digress

    Public Declare Sub DM_Digress1 Lib "graphics.dll" ()

    ''' <summary>
    ''' All four declarations bind the same native entry point. Only the type of the first argument
    ''' differs, and the second argument is the byte or character count.
    ''' </summary>
    Public Declare Sub DM_Digress2_Long Lib "graphics.dll" Alias "DM_Digress2" (ByRef a As Integer, ByVal nBytes As Integer)
    Public Declare Sub DM_Digress2_Byte Lib "graphics.dll" Alias "DM_Digress2" (ByRef a As Byte, ByVal nBytes As Integer)
    Public Declare Sub DM_Digress2_Double Lib "graphics.dll" Alias "DM_Digress2" (ByRef a As Double, ByVal nBytes As Integer)
    Public Declare Sub DM_Digress2_String Lib "graphics.dll" Alias "DM_Digress2" (ByVal S As String, ByVal NCharacters As Integer)

    Public Declare Sub DM_Digress3 Lib "graphics.dll" (ByRef LL As Integer)


    ''' <summary>
    ''' Each of the 1A, 1B and 1C routines calls DM_Digress1 and then passes fixed data without
    ''' reading any result.
    ''' </summary>
    Sub DM_Digress1A()
        DM_Digress1()

        Dig2_String(DoubleToStr(3.14159, 12))

        Dim i As Integer
        Dim bb As Byte
        bb = CByte(&HD4)
        For i = 1 To 30
            DM_Digress2_Byte(bb, 1)
        Next i
        Dig2_String(DoubleToStr(2, 12))
    End Sub

    Sub DM_Digress1B()
        DM_Digress1()
        Dim s As String
        s = New String("X"c, 31)
        Dig2_String(s)
        Dig2_String(DoubleToStr(7, 11))
        Dig2_String(DoubleToStr(2.71828, 11))
    End Sub

    Sub DM_Digress1C()
        DM_Digress1()
        Dim s As String
        s = "UV;" & New String("X"c, 4)
        Dig2_String(s)
        Dig2_String(DoubleToStr(11, 10))
        Dig2_String(DoubleToStr(13, 10))
    End Sub


    ''' <summary>
    ''' Returns the first NPlaces characters of the square root of x as Str text, right-padded with
    ''' up to sixteen zeros. For x = 4 and NPlaces = 5, Str gives " 2", Trim gives "2", padding
    ''' gives "20000000000000000" and Left keeps "20000".
    ''' </summary>
    Public Function DoubleToStr(ByVal x As Double, _
        ByVal NPlaces As Integer) As String
        Dim s1 As String, s2 As String
        s1 = Trim(Str(Math.Sqrt(x)))
        If Len(s1) < NPlaces Then s1 = s1 & "0000000000000000"
        s2 = Left$(s1, NPlaces)
        DoubleToStr = s2
    End Function

    ''' <summary>
    ''' Unlike HashOfString, sends S with no leading strings and returns lowercase hex.
    ''' </summary>
    Public Function TestOneString(ByRef S As String) As String
        DM_Digress1()
        Dig2_String(S)
        TestOneString = Digress3StringResult
    End Function
    Private Function PaddedLongToHex(ByVal L As Integer) As String
        ' 2 ^ 31 is too big for Len(lCase(hex(lValue)))

        Dim S1 As String
        ' Hex of a negative value gives its two's-complement digits, so -1 becomes "ffffffff", and
        ' 255 pads to "000000ff".
        S1 = LCase(Hex$(L))
        S1 = "00000000" & S1
        PaddedLongToHex = Right$(S1, 8)
    End Function


    ''' <summary>
    ''' Concatenates Ls(4), Ls(3), Ls(2) and Ls(1) in that order, at eight hex digits each. Ls(0) is
    ''' not read.
    ''' </summary>
    Public Function Digress3StringResult() As String
        ' This function is copied from other digress modules.
        Dim Ls(4) As Integer
        ' The following line uses ls(1) instead of just ls.
        ' specifically intended to avoid a warning message.
        DM_Digress3(Ls(1))
        Digress3StringResult = PaddedLongToHex(Ls(4)) & _
            PaddedLongToHex(Ls(3)) & _
             PaddedLongToHex(Ls(2)) & _
             PaddedLongToHex(Ls(1))
    End Function


    Sub Dig2_String(ByVal S As String)
        ' Declare marshals strings as ANSI by default, so Len(S) also equals the byte count sent.
        DM_Digress2_String(S, Len(S))
    End Sub
    ''' <summary>
    ''' Lowercases the whitespace-normalized text before sending it, so case and extra spacing do
    ''' not change what is passed.
    ''' </summary>
    Sub Dig2_StringRemoveExtraWhiteSpace(ByVal S As String)
        Dig2_String(LCaseRemoveExtraWhiteSpace(S))
    End Sub


    ''' <summary>
    ''' Applies replace_every_string for double spaces, double CRLFs, and a space before or after a
    ''' CRLF. It then removes one leading and one trailing CRLF and trims outer spaces.
    ''' </summary>
    Public Function RemoveExtraWhiteSpace(ByVal S As String) As String

        Dim S1 As String
        S1 = su.replace_every_string(S, "  ", " ")
        S1 = su.replace_every_string(S1, vbCrLf & vbCrLf, vbCrLf)
        S1 = su.replace_every_string(S1, " " & vbCrLf, vbCrLf)
        S1 = su.replace_every_string(S1, vbCrLf & " ", vbCrLf)

        If Left(S1, 2) = vbCrLf Then S1 = Mid$(S1, 3)
        If Right$(S1, 2) = vbCrLf Then S1 = Left$(S1, Len(S1) - 2)
        RemoveExtraWhiteSpace = Trim(S1)
    End Function

    Private Function LCaseRemoveExtraWhiteSpace(ByVal S As String) As String
        LCaseRemoveExtraWhiteSpace = LCase(RemoveExtraWhiteSpace(S))
    End Function

    Function HashStartX(ByVal x As Double) As String
        ' Keeps the first eight characters of CStr(x) and turns a comma into a dot. So 1/7 gives
        ' "0.142857" whether the culture writes "0.142857…" or "0,142857…".
        HashStartX = su.replace_every_string(Left(CStr(x), 8), ",", ".")
    End Function
    ''' <summary>
    ''' Sends the same three strings after DM_Digress1 on every call, ahead of the caller's data in
    ''' HashOfString.
    ''' </summary>
    Sub HashStart()
        DM_Digress1()
        Dig2_String("jf6")
        Dig2_String(HashStartX(1 / 7))
        Dig2_String(HashStartX(1 / 0.19))
    End Sub

    Public Function HashOfString(ByVal S As String) As String
        HashStart()
        Dig2_String(S)
        HashOfString = UCase$(Digress3StringResult())
    End Function

End Module
End Namespace
