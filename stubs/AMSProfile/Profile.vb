' Replacement of the AMS.Profile library, not the real one: only the members ClsOptions calls.
' A profile holds entries (name = text value) grouped in sections.

Namespace AMS.Profile

    Public MustInherit Class Profile

        ''' <summary> Where the profile is stored, for example the file name. </summary>
        Public Property Name As String

        ''' <summary> A read-only profile refuses every write. </summary>
        Public Property [ReadOnly] As Boolean

        ''' <summary> The stored text of the entry, or Nothing if it does not exist. </summary>
        Public MustOverride Function GetValue(ByVal section As String, ByVal entry As String) As Object

        ''' <summary> Stores the value as text (invariant culture); creates section and entry as needed. </summary>
        Public MustOverride Sub SetValue(ByVal section As String, ByVal entry As String, ByVal value As Object)

        ''' <summary> Removes the entry if it exists. </summary>
        Public MustOverride Sub RemoveEntry(ByVal section As String, ByVal entry As String)

        ''' <summary> The entry converted to the type of defaultValue, or defaultValue if the
        ''' entry is missing or cannot be converted. </summary>
        Public Function GetValue(ByVal section As String, ByVal entry As String, ByVal defaultValue As Object) As Object
            Dim value As Object = GetValue(section, entry)
            If value Is Nothing Then Return defaultValue
            Try
                Return Convert.ChangeType(value, defaultValue.GetType, Globalization.CultureInfo.InvariantCulture)
            Catch ex As Exception
                Return defaultValue
            End Try
        End Function

        Public Function HasEntry(ByVal section As String, ByVal entry As String) As Boolean
            Return GetValue(section, entry) IsNot Nothing
        End Function

    End Class

End Namespace
