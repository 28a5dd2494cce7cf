' Stores and reads application settings in the Windows registry through the ANSI advapi32 entry
' points, under a root picked with SetHKey that starts as the current user. Every public read,
' write, delete or enumerate call builds its key path with SubKey, so the root, company and
' application name are the only state shared between calls. Each call opens or creates its own key
' handle and closes it before returning, and no handle is kept between calls. The typed helpers
' turn Double, Integer and Boolean values into the text form that GetSetting_Renamed and
' SaveSetting_Renamed read and write. In every method a key of "*" selects the key's default
' (unnamed) value.
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility

Imports Microsoft.Win32


Namespace ClassLibrary1
<System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> Public Class CRegSettings

    Private Declare Function lstrlen Lib "kernel32" Alias "lstrlenA" (ByVal lpString As String) As Integer
    ' Mono cannot pass Nothing through a VB String parameter, which it copies back: names that may be
    ' Nothing go as plain LPStr, and the size query passes its null buffer as IntPtr.Zero.
    ''' <summary>
    ''' The ANSI entry points are used, so strings are marshalled as single-byte text.
    ''' </summary>
    Private Declare Function RegOpenKeyEx Lib "advapi32.dll" Alias "RegOpenKeyExA" (ByVal hKey As Integer, ByVal lpSubKey As String, ByVal ulOptions As Integer, ByVal samDesired As Integer, ByRef phkResult As Integer) As Integer
    Private Declare Function RegCreateKeyEx_Long Lib "advapi32.dll" Alias "RegCreateKeyExA" (ByVal hKey As Integer, ByVal lpSubKey As String, ByVal Reserved As Integer, <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPStr)> ByVal lpClass As String, ByVal dwOptions As Integer, ByVal samDesired As Integer, ByRef lpSecurityAttributes As Integer, ByRef phkResult As Integer, ByRef lpdwDisposition As Integer) As Integer
    ''' <summary>
    ''' The same exports are declared several times with different data parameter types, so a caller
    ''' can pass a null pointer, a string buffer, the first byte of an array or an Integer by
    ''' reference.
    ''' </summary>
    Private Declare Function RegQueryValueEx_Size Lib "advapi32.dll" Alias "RegQueryValueExA" (ByVal hKey As Integer, <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPStr)> ByVal lpValueName As String, ByVal lpReserved As Integer, ByRef lpType As Integer, ByVal lpData As IntPtr, ByRef lpcbData As Integer) As Integer
    Private Declare Function RegQueryValueEx_String Lib "advapi32.dll" Alias "RegQueryValueExA" (ByVal hKey As Integer, <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPStr)> ByVal lpValueName As String, ByVal lpReserved As Integer, ByRef lpType As Integer, ByVal lpData As String, ByRef lpcbData As Integer) As Integer
    Private Declare Function RegSetValueEx_String Lib "advapi32.dll" Alias "RegSetValueExA" (ByVal hKey As Integer, <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPStr)> ByVal lpValueName As String, ByVal Reserved As Integer, ByVal dwType As Integer, ByVal lpData As String, ByVal cbData As Integer) As Integer
    Private Declare Function RegSetValueEx_Byte Lib "advapi32.dll" Alias "RegSetValueExA" (ByVal hKey As Integer, <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPStr)> ByVal lpValueName As String, ByVal Reserved As Integer, ByVal dwType As Integer, ByRef lpData As Byte, ByVal cbData As Integer) As Integer
    Private Declare Function RegSetValueEx_Long Lib "advapi32.dll" Alias "RegSetValueExA" (ByVal hKey As Integer, <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPStr)> ByVal lpValueName As String, ByVal Reserved As Integer, ByVal dwType As Integer, ByRef lpData As Integer, ByVal cbData As Integer) As Integer
    Private Declare Function RegDeleteKey Lib "advapi32.dll" Alias "RegDeleteKeyA" (ByVal hKey As Integer, ByVal lpSubKey As String) As Integer
    Private Declare Function RegDeleteValue Lib "advapi32.dll" Alias "RegDeleteValueA" (ByVal hKey As Integer, <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPStr)> ByVal lpValueName As String) As Integer
    Private Declare Function RegCloseKey Lib "advapi32.dll" (ByVal hKey As Integer) As Integer

    ''' <summary>
    ''' Type, data and data-size are passed as zero, so only the value name is fetched;
    ''' lpcbValueName goes in as the buffer size and comes back as the name length without its
    ''' terminator.
    ''' </summary>
    Private Declare Function RegEnumValue Lib "advapi32.dll" Alias "RegEnumValueA" (ByVal hKey As Integer, ByVal dwIndex As Integer, ByVal lpValueName As String, ByRef lpcbValueName As Integer, ByVal lpReserved As Integer, ByVal lpType As Integer, ByVal lpData As Integer, ByVal lpcbData As Integer) As Integer
    ''' <summary>
    ''' RegEnumKey reports no name length, so the caller must cut the returned buffer at its first
    ''' null.
    ''' </summary>
    Private Declare Function RegEnumKey Lib "advapi32.dll" Alias "RegEnumKeyA" (ByVal hKey As Integer, ByVal dwIndex As Integer, ByVal lpName As String, ByVal cbName As Integer) As Integer

    ''' <summary>
    ''' SetHKey maps these choices to the predefined root handles below, and any other number leaves
    ''' the current root unchanged.
    ''' </summary>
    Enum RegSettingsHKey
        CurrentUser = 1
        LocalMachine = 2
        ClassesRoot = 3
    End Enum

    Private Const HKEY_CLASSES_ROOT = &H80000000
    Private Const HKEY_CURRENT_USER = &H80000001
    Private Const HKEY_LOCAL_MACHINE = &H80000002
    Private Const HKEY_USERS = &H80000003
    Private Const HKEY_PERFORMANCE_DATA = &H80000004
    Private Const HKEY_CURRENT_CONFIG = &H80000005
    Private Const HKEY_DYN_DATA = &H80000006

    Private Const REG_CREATED_NEW_KEY = &H1
    Private Const REG_OPENED_EXISTING_KEY = &H2
    Private Const REG_OPTION_RESERVED = &H0             '  Parameter is reserved
    Private Const REG_OPTION_NON_VOLATILE = &H0         '  Key is preserved
    Private Const REG_OPTION_VOLATILE = &H1             '  Key is not preserved
    Private Const REG_OPTION_CREATE_LINK = &H2          '  Created key is a
    Private Const REG_OPTION_BACKUP_RESTORE = &H4       '  open for backup or restore
    Private Const Delete = &H10000
    Private Const READ_CONTROL = &H20000
    Private Const WRITE_DAC = &H40000
    Private Const WRITE_OWNER = &H80000
    Private Const SYNCHRONIZE = &H100000
    Private Const STANDARD_RIGHTS_READ = (READ_CONTROL)
    Private Const STANDARD_RIGHTS_WRITE = (READ_CONTROL)
    Private Const STANDARD_RIGHTS_EXECUTE = (READ_CONTROL)
    Private Const STANDARD_RIGHTS_REQUIRED = &HF0000
    Private Const STANDARD_RIGHTS_ALL = &H1F0000
    Private Const SPECIFIC_RIGHTS_ALL = &HFFFFFFFF

    Private Const KEY_QUERY_VALUE = &H1
    Private Const KEY_SET_VALUE = &H2
    Private Const KEY_CREATE_SUB_KEY = &H4
    Private Const KEY_ENUMERATE_SUB_KEYS = &H8
    Private Const KEY_NOTIFY = &H10
    Private Const KEY_CREATE_LINK = &H20
    ''' <summary>
    ''' Combined masks: KEY_READ is &amp;H20000 (standard read) + query &amp;H1 + enumerate &amp;H8
    ''' + notify &amp;H10 = &amp;H20019, and KEY_WRITE is &amp;H20000 + set &amp;H2 + create-subkey
    ''' &amp;H4 = &amp;H20006.
    ''' </summary>
    Private Const KEY_READ = &H20019
    Private Const KEY_WRITE = &H20006
    Private Const KEY_ALL_ACCESS = &HF003F
    Private Const KEY_EXECUTE = (KEY_READ)

    ''' <summary>
    ''' The Reg functions return these codes directly, and every method here treats only zero as
    ''' success.
    ''' </summary>
    Private Const ERROR_SUCCESS = 0
    Private Const ERROR_MORE_DATA = 234
    Private Const ERROR_NO_MORE_ITEMS = 259

    Private Const REG_SZ = 1
    Private Const REG_BINARY = 3
    Private Const REG_DWORD = 4

    ''' <summary>
    ''' Company and application name form the middle of every path that SubKey builds outside the
    ''' classes root.
    ''' </summary>
    Private m_Company As String
    Private m_AppName As String
    ''' <summary>
    ''' Root handle passed to every open or create call, and also the value SubKey checks to choose
    ''' its path layout.
    ''' </summary>
    Private m_HKey As Integer

    Private Const defCompany As String = "Zenrara"
    Private Const defProduct As String = "6.0"

    ''' <summary>
    ''' Puts the default company, the default application name and the current-user root in place,
    ''' and is called from New.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        m_Company = defCompany
        m_AppName = defProduct
        m_HKey = HKEY_CURRENT_USER
    End Sub


    Public Sub New()
        Class_Initialize_Renamed()
    End Sub

    ''' <summary>
    ''' The change affects every later call, including how SubKey lays out paths.
    ''' </summary>
    Public Sub SetHKey(ByVal hKey As RegSettingsHKey)
        If hKey = RegSettingsHKey.CurrentUser Then
            m_HKey = HKEY_CURRENT_USER
        ElseIf hKey = RegSettingsHKey.LocalMachine Then
            m_HKey = HKEY_LOCAL_MACHINE
        ElseIf hKey = RegSettingsHKey.ClassesRoot Then
            m_HKey = HKEY_CLASSES_ROOT
        End If
    End Sub

    Public Property Company() As String
        Get
            Company = m_Company
        End Get
        Set(ByVal Value As String)
            ' Nothing or an empty string restores the default; trimming happens after the length
            ' check, so a value made only of spaces is stored as an empty string.
            If Len(Value) > 0 Then
                m_Company = Trim(Value)
            Else
                m_Company = defCompany
            End If

        End Set
    End Property

    Public Property AppName() As String
        Get
            AppName = m_AppName
        End Get
        Set(ByVal Value As String)
            If Len(Value) > 0 Then
                m_AppName = Trim(Value)
            Else
                m_AppName = defProduct
            End If
        End Set
    End Property

    ''' <summary>
    ''' With a key, deletes that value from the section; without a key, deletes the subkey named
    ''' Section directly under the application key, and that name does not go through SubKey.
    ''' </summary>
    Public Function DeleteSetting_Renamed(ByVal Section As String, Optional ByVal key As String = "") As Boolean
        Dim hKey, hSection As Integer
        Dim nRet As Integer
        Dim sBuffer As String

        If Len(key) > 0 Then
            hKey = m_HKey
            sBuffer = SubKey(Section)
            nRet = RegOpenKeyEx(hKey, sBuffer, 0, KEY_ALL_ACCESS, hSection)
            If nRet = 0 Then
                If key = "*" Then
                    ' vbNullString goes to the API as a null pointer, which names the key's
                    ' default value.
                    key = vbNullString
                End If
                nRet = RegDeleteValue(hSection, key)
                RegCloseKey(hSection)
            End If
        Else
            hKey = m_HKey
            sBuffer = SubKey("")
            nRet = RegOpenKeyEx(hKey, sBuffer, 0, KEY_ALL_ACCESS, hSection)
            If nRet = 0 Then
                nRet = RegDeleteKey(hSection, Section)
                RegCloseKey(hSection)
            End If
        End If
        ' nRet keeps the code of the last call made, so False covers both a failed open and a
        ' failed delete.
        DeleteSetting_Renamed = (nRet = 0)
    End Function


    ''' <summary>
    ''' Str always writes a period as the decimal separator, and Val only reads a period, so stored
    ''' commas are passed through replace_every_string with "," and "." first; for example "3,5"
    ''' becomes "3.5" and yields 3.5, while text that is not a number yields 0.
    ''' </summary>
    Public Function GetSettingD(ByVal Section As String, ByVal key As String, Optional ByVal Default_Renamed As Double = 0.0#) As Double
        Dim dVal As String

        dVal = GetSetting_Renamed(Section, key, Trim(Str(Default_Renamed)))
        If InStr(dVal, ",") > 0 Then dVal = replace_every_string(dVal, ",", ".")
        GetSettingD = Val(dVal)
    End Function

    Public Function GetSettingI(ByVal Section As String, ByVal key As String, Optional ByVal Default_Renamed As Integer = 0) As Integer
        ' The Double result is converted to Integer on return, which rounds half to even (2.5
        ' gives 2, 3.7 gives 4); a value outside the Integer range raises an overflow error.
        GetSettingI = GetSettingD(Section, key, Default_Renamed)
    End Function

    Public Function GetSettingB(ByVal Section As String, ByVal key As String, Optional ByVal Default_Renamed As Boolean = False) As Boolean
        Dim bVal As String

        If Default_Renamed Then
            bVal = "True"
        Else
            bVal = "False"
        End If

        bVal = GetSetting_Renamed(Section, key, bVal)
        ' The comparison is exact and case-sensitive, so "true" or "1" read as False; a missing
        ' value returns the default's own text, so the default survives.
        GetSettingB = (bVal = "True")
    End Function

    ''' <summary>
    ''' Returns the default unless the key opens, the value exists with a non-zero size and the
    ''' second read succeeds; the value's type comes back in nBuffer but is not checked.
    ''' </summary>
    Public Function GetSetting_Renamed(ByVal Section As String, ByVal key As String, Optional ByVal Default_Renamed As String = "") As String
        Dim hKey, hSection As Integer
        Dim nRet As Integer
        Dim nSize As Integer
        Dim nBuffer As Integer
        Dim nValLen As Integer
        Dim sBuffer As String

        GetSetting_Renamed = Default_Renamed
        hKey = m_HKey
        nRet = RegOpenKeyEx(hKey, SubKey(Section), 0, KEY_QUERY_VALUE, hSection)
        If nRet = 0 Then  ' ERROR_SUCCESS
            If key = "*" Then
                key = vbNullString
            End If
            ' First pass with a null data buffer only asks for the size in bytes, which for text
            ' includes the terminating null.
            nRet = RegQueryValueEx_Size(hSection, key, 0, nBuffer, IntPtr.Zero, nSize)
            If nRet = 0 Then
                If (nSize > 0) Then
                    sBuffer = Space(nSize)
                    nValLen = Len(sBuffer)
                    nRet = RegQueryValueEx_String(hSection, key, 0, nBuffer, sBuffer, nValLen)
                    If nRet = 0 Then
                        ' Drops the terminator counted in nSize: a stored "abc" reports 4 bytes,
                        ' fills a 4-character buffer, and returns "abc".
                        GetSetting_Renamed = Left(sBuffer, nSize - 1)
                    End If
                End If
            End If
            RegCloseKey(hSection)
        End If
    End Function


    ''' <summary>
    ''' Returns the name of the value at ValueIndex, EndCode once the index passes the last value,
    ''' and ErrorCode when the key cannot be opened or the call fails, so a caller counts up from 0
    ''' until it gets EndCode or ErrorCode.
    ''' </summary>
    Public Function EnumerateValues(ByVal Section As String, ByVal ValueIndex As Integer, ByVal EndCode As String, ByVal ErrorCode As String) As String
        Dim hKey, hSection As Integer
        Dim nRet As Integer
        Dim nSize As Integer
        Dim sBuffer As String
        Dim lReserved As Integer

        lReserved = 0
        EnumerateValues = ErrorCode
        hKey = m_HKey
        sBuffer = SubKey(Section)
        ' Opening requests read access only, so a caller without write rights can enumerate.
        nRet = RegOpenKeyEx(hKey, sBuffer, 0, KEY_READ, hSection)
        If nRet = 0 Then  'success
            sBuffer = New String(Chr(0), 2000)
            nSize = Len(sBuffer)
            nRet = RegEnumValue(hSection, ValueIndex, sBuffer, nSize, lReserved, 0, 0, 0)
            If nRet = 0 Then
                ' After success nSize holds the length of the name, so Left removes the null
                ' padding.
                EnumerateValues = Left(sBuffer, nSize)
            ElseIf nRet = ERROR_NO_MORE_ITEMS Then
                EnumerateValues = EndCode
            Else
                EnumerateValues = ErrorCode
            End If
            RegCloseKey(hSection)
        End If
    End Function

    ''' <summary>
    ''' Follows the same index, EndCode and ErrorCode protocol as EnumerateValues, but for subkey
    ''' names, using a 256-character buffer.
    ''' </summary>
    Public Function EnumerateKeys(ByVal Section As String, ByVal ValueIndex As Integer, ByVal EndCode As String, ByVal ErrorCode As String) As String
        Dim hKey, hSection As Integer
        Dim nRet As Integer
        Dim nSize As Integer
        Dim sBuffer As String
        Dim lReserved As Integer

        lReserved = 0
        EnumerateKeys = ErrorCode
        hKey = m_HKey
        sBuffer = SubKey(Section)
        nRet = RegOpenKeyEx(hKey, sBuffer, 0, KEY_READ, hSection)
        If nRet = 0 Then  'success
            sBuffer = New String(Chr(0), 256)
            nSize = Len(sBuffer)
            nRet = RegEnumKey(hSection, ValueIndex, sBuffer, nSize)
            If nRet = 0 Then
                EnumerateKeys = shorten_cstring$(sBuffer)
            ElseIf nRet = ERROR_NO_MORE_ITEMS Then
                EnumerateKeys = EndCode
            Else
                EnumerateKeys = ErrorCode
            End If
            RegCloseKey(hSection)
        End If
    End Function

    Public Function SaveSettingD(ByVal Section As String, ByVal key As String, ByVal DSetting As Double) As Boolean
        ' Str puts a leading space before a non-negative number and Trim removes it, so 2.5 is
        ' stored as "2.5", which GetSettingD reads back whatever the culture.
        SaveSettingD = SaveSetting_Renamed(Section, key, Trim(Str(DSetting)))
    End Function

    ''' <summary>
    ''' Stores the exact text "True" or "False" that GetSettingB compares against.
    ''' </summary>
    Public Function SaveSettingB(ByVal Section As String, ByVal key As String, ByVal BSetting As Boolean) As Boolean
        Dim bVal As String

        If BSetting Then
            bVal = "True"
        Else
            bVal = "False"
        End If
        SaveSettingB = SaveSetting_Renamed(Section, key, bVal)
    End Function
    ''' <summary>
    ''' RegCreateKeyEx opens the section or creates it, along with any missing parent keys, so a
    ''' write needs no prior setup; whether the key was new (nDisposition) is ignored.
    ''' </summary>
    Public Function SaveSetting_Renamed(ByVal Section As String, ByVal key As String, ByVal Setting As String) As Boolean
        Dim hKey, hNewKey As Integer
        Dim nRet, nDisposition As Integer

        hKey = m_HKey
        nRet = RegCreateKeyEx_Long(hKey, SubKey(Section), 0, vbNullString, _
                    REG_OPTION_NON_VOLATILE, KEY_ALL_ACCESS, 0, _
                    hNewKey, nDisposition)
        If nRet = 0 Then  ' success
            If key = "*" Then
                key = vbNullString
            End If
            ' The size counts the terminating null of the text.
            nRet = RegSetValueEx_String(hNewKey, key, 0, REG_SZ, Setting, Len(Setting) + 1)
            RegCloseKey(hNewKey)
        End If
        SaveSetting_Renamed = (nRet = 0)
    End Function

    ''' <summary>
    ''' Passing the first element by reference hands the API the start of the array's data; for
    ''' bounds 0 to 9 the size is 9 - 0 + 1 = 10 bytes.
    ''' </summary>
    Public Function SaveBinary(ByVal Section As String, ByVal key As String, ByVal Setting() As Byte) As Boolean
        Dim hKey, hNewKey As Integer
        Dim nRet, nDisposition As Integer
        Dim nSize As Integer
        Dim i As Integer

        hKey = m_HKey
        nRet = RegCreateKeyEx_Long(hKey, SubKey(Section), 0, vbNullString, _
                                REG_OPTION_NON_VOLATILE, KEY_ALL_ACCESS, 0, _
                                hNewKey, nDisposition)
        If nRet = 0 Then  ' success
            If key = "*" Then
                key = vbNullString
            End If
            i = LBound(Setting)
            nSize = UBound(Setting) - i + 1
            nRet = RegSetValueEx_Byte(hNewKey, key, 0, REG_BINARY, Setting(i), nSize)
            RegCloseKey(hNewKey)
        End If
        SaveBinary = (nRet = 0)
    End Function

    Public Function SaveDword(ByVal Section As String, ByVal key As String, ByVal LSetting As Integer) As Boolean
        Dim hKey, hNewKey As Integer
        Dim nRet, nDisposition As Integer

        hKey = m_HKey
        nRet = RegCreateKeyEx_Long(hKey, SubKey(Section), 0, vbNullString, _
                    REG_OPTION_NON_VOLATILE, KEY_ALL_ACCESS, 0, _
                    hNewKey, nDisposition)
        If nRet = 0 Then  ' success
            If key = "*" Then
                key = vbNullString
            End If
            ' The Integer is passed by reference and its 4 bytes are stored as a REG_DWORD.
            nRet = RegSetValueEx_Long(hNewKey, key, 0, REG_DWORD, LSetting, 4)
            RegCloseKey(hNewKey)
        End If
        SaveDword = (nRet = 0)
    End Function

    ''' <summary>
    ''' Builds the path below the root: under the classes root Section is used as given; a Section
    ''' that starts with a backslash and has more after it is taken as absolute from the root, so
    ''' "\Software\X" gives "Software\X"; otherwise "Window" gives
    ''' "Software\&lt;Company&gt;\&lt;AppName&gt;\Window", and an empty Section gives the
    ''' application key itself.
    ''' </summary>
    Private Function SubKey(Optional ByVal Section As String = "") As String
        If m_HKey = HKEY_CLASSES_ROOT Then
            SubKey = Section
        ElseIf Len(Section) > 1 AndAlso Left(Section, 1) = "\" Then
            SubKey = Mid(Section, 2)
        Else
            SubKey = "Software\" & m_Company & "\" & m_AppName
            If Len(Section) > 0 Then
                SubKey = SubKey & "\" & Section
            End If
        End If
    End Function
End Class
End Namespace
