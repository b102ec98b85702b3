' Wraps the kernel32 profile-string functions to read and write values in one INI file by section
' and key. The path lives in one field, set by the constructor or the IniFile property, and both
' methods pass it on each call. Failures come back as False or an empty string, not exceptions.
Imports System
Imports System.Text
Imports System.ComponentModel
Imports System.IO

Namespace CommonLib
    Public Class clsIniFile
#Region "Declares"
        Private m_strIniFile As String
        <DefaultValue(""), Description("INI文件")> Property IniFile() As String
            Get
                Return m_strIniFile
            End Get
            Set(ByVal Value As String)
                ' A path that does not exist is ignored, keeping the earlier one; the constructor
                ' stores any path unchecked.
                If File.Exists(Value) Then m_strIniFile = Value
            End Set
        End Property

        Private Declare Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileString" (ByVal Section As String, ByVal Key As String, ByVal Value As String, ByVal FilePath As String) As Long

        Private Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileString" (ByVal Section As String, ByVal Key As String, ByVal DefaultValue As String, ByVal retValue As StringBuilder, ByVal Size As Integer, ByVal FilePath As String) As Integer
#End Region

#Region "Constructor"
        Public Sub New()
            ' Nothing to do
        End Sub

        Public Sub New(ByVal strIniFile As String)
            m_strIniFile = strIniFile
        End Sub
#End Region

        ' Write values into INI File
#Region "WriteValue"
        Public Function IniWriteValue(ByVal Section As String, ByVal Key As String, ByVal Value As String) As Boolean
            Try
                ' The API result is discarded, so True only means no exception was raised.
                WritePrivateProfileString(Section, Key, Value, m_strIniFile)
                Return True
            Catch ex As System.Exception
                Return False
            End Try
        End Function
#End Region

        ' Read values from INI File
#Region "ReadValue"
        Public Function IniReadValue(ByVal Section As String, ByVal Key As String) As String
            Dim temp As StringBuilder
            Dim i As Integer

            Try
                temp = New StringBuilder(255)
                ' A missing key yields the empty default; longer values are cut to 254 characters
                ' by the 255-character buffer.
                i = GetPrivateProfileString(Section, Key, "", temp, 255, m_strIniFile)
            Catch ex As System.Exception
                Return ""
            End Try
            Return temp.ToString
        End Function
#End Region

    End Class
End Namespace
