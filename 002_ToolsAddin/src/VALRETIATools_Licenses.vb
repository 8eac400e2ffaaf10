Option Explicit On

Imports System.IO

''' <summary>
''' The tool licenses of this computer, read from the files *.lic in the folder "Licenses" beside
''' the add-in assembly. Each file holds one license, encrypted with MOD_Crypt. Its decrypted text
''' is one line of five fields separated by ";":
'''   tool index;tool name;SE version;tool key;expiry date (yyyy-MM-dd)
''' for example "12;Some Tool;220;{tool key};2030-12-31". A file that does not decrypt
''' (DecryptText gives "*****") or has another number of fields is no license.
''' No license file is part of this project.
''' </summary>
Class VALRETIATools_Licenses

    Friend Class LicenseEntry
        Public LicIndex As Integer
        Public LicName As String
        Public LicVersion As Integer
        Public LicKey As String
        Public LicDate As Date
    End Class

    Private _Licenses As New List(Of LicenseEntry)
    Private _LicenseVersion As Integer

    Public ReadOnly Property LicenseCount As Integer
        Get
            Return _Licenses.Count
        End Get
    End Property

    ''' <summary>
    ''' The SE version the licenses were read for.
    ''' </summary>
    Public ReadOnly Property LicenseVersion As Integer
        Get
            Return _LicenseVersion
        End Get
    End Property

    ''' <summary>
    ''' Exclusive upper bound: entries 0 to MaxIndex - 1 exist.
    ''' </summary>
    Public ReadOnly Property MaxIndex As Integer
        Get
            Return _Licenses.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal Index As Integer) As LicenseEntry
        Get
            Return _Licenses(Index)
        End Get
    End Property

    Public Sub ReadAllLicenses(ByVal SEVersion As Integer)
        Dim LicPath As String = Path.Combine(My.Application.Info.DirectoryPath, "Licenses")
        Dim Fields() As String

        _LicenseVersion = SEVersion
        _Licenses.Clear()
        If Not Directory.Exists(LicPath) Then Return

        For Each LicFile As String In Directory.GetFiles(LicPath, "*.lic")
            Fields = DecryptText(File.ReadAllText(LicFile).Trim).Split(";"c)
            If Fields.Length <> 5 Then Continue For
            Try
                Dim Lic As New LicenseEntry
                Lic.LicIndex = CInt(Fields(0))
                Lic.LicName = Fields(1)
                Lic.LicVersion = CInt(Fields(2))
                Lic.LicKey = Fields(3)
                Lic.LicDate = Date.ParseExact(Fields(4), "yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture)
                _Licenses.Add(Lic)
            Catch ex As Exception
                ' a field that does not parse: no license
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Checks the licenses for ToolIndex: LicenseOK if one matches SEVersion and ToolKey and has
    ''' not expired on TestDate, otherwise the status of the last one found for the index
    ''' (LicenseNotFound if there is none).
    ''' </summary>
    Public Function TestLicense1(ByVal ToolIndex As Integer, ByVal SEVersion As Integer, ByVal ToolKey As String, ByVal TestDate As Date) As SEAddinToolInfo.LicenseStatus
        Dim Status As SEAddinToolInfo.LicenseStatus = SEAddinToolInfo.LicenseStatus.LicenseNotFound
        For Each Lic As LicenseEntry In _Licenses
            If Lic.LicIndex = ToolIndex Then
                If Lic.LicVersion <> SEVersion Then
                    Status = SEAddinToolInfo.LicenseStatus.LicenseVersionFail
                ElseIf Lic.LicKey <> ToolKey Then
                    Status = SEAddinToolInfo.LicenseStatus.LicenseInvalid
                ElseIf TestDate.Date > Lic.LicDate Then
                    Status = SEAddinToolInfo.LicenseStatus.LicenseDateFail
                Else
                    Return SEAddinToolInfo.LicenseStatus.LicenseOK
                End If
            End If
        Next
        Return Status
    End Function

End Class
