Imports SolidEdgeFramework

''' <summary>
''' Named attributes in the attribute set AttributeListName of a Solid Edge object (a sheet).
''' </summary>
Friend Class SE_Attributes
    ''' <summary>
    ''' Every method looks up the attribute set by this name, so it must be set before the first
    ''' call; all instances with the same name read and write the same set on an object.
    ''' </summary>
    Public Property AttributeListName As String = ""

    Private Function GetSet(ByVal SEObject As Object) As AttributeSet
        ' Callers treat a Nothing result as the object not yet having this set.
        Return CType(SEObject.AttributeSets, AttributeSets).Item(AttributeListName)
    End Function

    ''' <summary>The number of attributes in the list on the object, 0 when it has none.</summary>
    Default Public ReadOnly Property Item(ByVal SEObject As Object) As Integer
        Get
            Dim ASet As AttributeSet = GetSet(SEObject)
            Return If(ASet Is Nothing, 0, ASet.Count)
        End Get
    End Property

    Public Function IsAttributePresent(ByVal SEObject As Object, ByVal Name As String) As Boolean
        Dim ASet As AttributeSet = GetSet(SEObject)
        Return ASet IsNot Nothing AndAlso ASet.Contains(Name)
    End Function

    Public Function GetAttributeByName(ByVal SEObject As Object, ByVal Name As String) As String
        Dim ASet As AttributeSet = GetSet(SEObject)
        ' With no set on the object the text is empty, so a missing set and an empty value read
        ' the same.
        If ASet Is Nothing Then Return ""
        Return CStr(ASet.Value(Name))
    End Function

    Public Sub SetAttributeByName(ByVal SEObject As Object, ByVal Name As String, ByVal Value As String)
        Dim ASet As AttributeSet = GetSet(SEObject)
        ' Only writing creates the set; reading and deleting never add one to the object.
        If ASet Is Nothing Then ASet = CType(SEObject.AttributeSets, AttributeSets).Add(AttributeListName)
        ASet.Value(Name) = Value
    End Sub

    Public Sub DeleteAttributeByName(ByVal SEObject As Object, ByVal Name As String)
        Dim ASet As AttributeSet = GetSet(SEObject)
        ' With no set on the object, deleting does nothing.
        If ASet IsNot Nothing Then ASet.Remove(Name)
    End Sub
End Class
