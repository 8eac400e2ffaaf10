Imports System.IO
Imports System.Xml

''' <summary>
''' Language texts from plain XML files "&lt;LangFilePath&gt;\&lt;AppName&gt;_&lt;Language&gt;.xml":
''' &lt;NLS&gt;&lt;Text key="..."&gt;value&lt;/Text&gt;...&lt;/NLS&gt;. A value may hold one "%1", which
''' the optional parameter of GetNLString replaces. Error codes: 1 key not found, 2 substitute
''' error, 3 value error. The add-in and the tools compile this same file.
''' </summary>
Public Class NLS
    Private _Texts As New Dictionary(Of String, String)
    Private _Language As String = ""

    Public Property AppName As String = ""
    Public Property LangFilePath As String = ""
    Public Property LastError As String = ""

    Public Sub New()
    End Sub

    Public Sub New(ByVal AppName As String, ByVal Culture As String, ByVal LangFilePath As String)
        Me.AppName = AppName
        Me.LangFilePath = LangFilePath
        Language = Culture
    End Sub

    ''' <summary>
    ''' Setting it loads that culture's file; on failure LastError tells why and the language is "".
    ''' </summary>
    Public Property Language As String
        Get
            Return _Language
        End Get
        Set(ByVal value As String)
            Dim FileName As String = Path.Combine(LangFilePath, AppName & "_" & value & ".xml")
            _Texts.Clear()
            _Language = ""
            LastError = ""
            Try
                Dim Doc As New XmlDocument
                Doc.Load(FileName)
                For Each Node As XmlElement In Doc.DocumentElement.SelectNodes("Text")
                    _Texts(Node.GetAttribute("key")) = Node.InnerText
                Next
                _Language = value
            Catch ex As Exception
                LastError = FileName & ": " & ex.Message
            End Try
        End Set
    End Property

    Public Function GetNLString(ByVal Key As String, Optional ByRef ErrorCode As Integer = 0, Optional ByVal Param As String = Nothing) As String
        Dim Text As String = Nothing
        ErrorCode = 0
        If Not _Texts.TryGetValue(Key, Text) Then
            ErrorCode = 1
            Return Key
        End If
        If Param IsNot Nothing Then
            If Text.Contains("%1") Then
                Text = Text.Replace("%1", Param)
            Else
                ErrorCode = 2
            End If
        End If
        Return Text
    End Function

    Public Function GetNLInt(ByVal Key As String, Optional ByRef ErrorCode As Integer = 0) As Integer
        Dim Text As String = GetNLString(Key, ErrorCode)
        Dim Value As Integer
        If ErrorCode = 0 AndAlso Not Integer.TryParse(Text.Trim, Value) Then ErrorCode = 3
        Return Value
    End Function
End Class
