' Reads and writes one string value of an INI file through the Windows profile functions. Set
' FullPath, Section and Key first, because GetStringValue and SetStringValue both pass those three
' fields straight to the API.
Option Strict On
Imports System.Text
Imports System.Runtime.InteropServices

Public Class clsRWini
    <DllImport("kernel32", CharSet:=CharSet.Ansi, SetLastError:=True)> _
    Private Shared Function GetPrivateProfileString(ByVal lpAppName As String, _
        ByVal lpKeyName As String, _
        ByVal lpDefault As String, _
        ByVal lpReturnedString As StringBuilder, _
        ByVal nSize As UInt32, ByVal lpFileName As String) As UInt32
    End Function

    <DllImport("KERNEL32.DLL", CharSet:=CharSet.Ansi, SetLastError:=True)> _
    Private Shared Function WritePrivateProfileString(ByVal lpAppName As String, _
        ByVal lpKeyName As String, _
        ByVal lpString As String, _
        ByVal lpFileName As String) As UInt32
    End Function

#Region "variables"
    ''' <summary>
    ''' Passed as the file name to both calls; the profile functions look for a name without a path
    ''' in the Windows directory.
    ''' </summary>
    Dim iniFile As String = String.Empty
    Private strSection As String = String.Empty
    Private strKey As String = String.Empty
#End Region

#Region "Property"
    Public Property FullPath() As String
        Get
            Return iniFile
        End Get
        Set(ByVal Value As String)
            iniFile = Value
        End Set
    End Property

    Public Property Section() As String
        Get
            Return strSection
        End Get
        Set(ByVal Value As String)
            strSection = Value
        End Set
    End Property

    Public Property Key() As String
        Get
            Return strKey
        End Get
        Set(ByVal Value As String)
            strKey = Value
        End Set
    End Property
#End Region

#Region "Public Function"
    Public Function GetStringValue() As String
        ' The buffer holds 1024 characters, so a longer value comes back truncated; a missing key
        ' yields the empty default.
        Dim sb As StringBuilder = New StringBuilder(1024)
        Call GetPrivateProfileString(strSection, strKey, String.Empty, sb, CType(sb.Capacity, UInt32), iniFile)

        Return sb.ToString()
    End Function

    Public Function SetStringValue(ByVal strValue As String) As Integer
        ' Returns the API's result: non-zero on success and 0 on failure.
        Return CType(WritePrivateProfileString(strSection, strKey, strValue, iniFile), Integer)
    End Function
#End Region
End Class
