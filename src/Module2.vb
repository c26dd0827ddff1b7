' Wraps the Windows kernel32 private-profile calls to read and write single key values in INI
' files, plus a plain existence check; each call names its own section, key and file, so no state
' is kept between calls.
Imports System.Text

Module Module2

    Declare Function WritePrivateProfileString Lib "kernel32" Alias _
"WritePrivateProfileStringA" (ByVal lpApplicationname As String, _
ByVal lpKeyname As String, _
ByVal lpString As String, _
ByVal lpFileName As String) As Integer

    Declare Auto Function GetPrivateProfileString Lib "kernel32" _
    (ByVal lpAppName As String, _
    ByVal lpKeyName As String, _
    ByVal lpDefault As String, _
    ByVal lpReturnedString As StringBuilder, _
    ByVal nSize As Integer, _
    ByVal lpFileName As String) As Integer

    Public Function ReadINI(ByVal iSection As String, _
    ByVal iKeyName As String, _
    ByVal iFileName As String) As Object

        Try
            ' The call copies up to the builder's 1024-character capacity into the buffer. A
            ' missing section, key or file yields the empty default, so the caller gets "" and
            ' gets Nothing only when an exception is caught.
            Dim sMessage As New StringBuilder(1024)
            Dim sDefault As String = ""
            GetPrivateProfileString(iSection, iKeyName, sDefault, sMessage, sMessage.Capacity, iFileName)
            ReadINI = sMessage.ToString

        Catch ex As Exception
            MsgBox(ex.Message)
            ReadINI = Nothing
        End Try
    End Function

    Public Sub WriteINI(ByVal iSection As String, _
    ByVal iKeyName As String, _
    ByVal iNewString As String, _
    ByVal iFileName As String)

        Try
            WritePrivateProfileString(iSection, iKeyName, iNewString, iFileName)

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Public Function CheckIni(ByVal iFileName As String) As Boolean


        If My.Computer.FileSystem.FileExists(iFileName) = True Then
            Return True
        Else
            Return False
        End If
    End Function
End Module
