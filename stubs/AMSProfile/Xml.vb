' Replacement of the AMS.Profile library, not the real one: a profile kept in an XML file
'   <profile><section name="S"><entry name="E">value</entry></section></profile>
' The file is read on every access and written on every SetValue.
Imports System.IO

Namespace AMS.Profile

    Public Class Xml
        Inherits Profile

        ''' <summary> Default file: "(entry assembly name).xml" in the user's application data folder. </summary>
        Public Sub New()
            Me.New(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData),
                                If(Reflection.Assembly.GetEntryAssembly(), GetType(Xml).Assembly).GetName.Name & ".xml"))
        End Sub

        Public Sub New(ByVal fileName As String)
            Name = fileName
        End Sub

        Public Overrides Function GetValue(ByVal section As String, ByVal entry As String) As Object
            Dim entryElement As XElement = Find(Find(Load().Root, "section", section), "entry", entry)
            If entryElement Is Nothing Then Return Nothing
            Return entryElement.Value
        End Function

        ''' <summary>
        ''' Raises no Changing or Changed event, unlike the AMS.Profile library, whose SetValue
        ''' raises both around the write.
        ''' </summary>
        Public Overrides Sub SetValue(ByVal section As String, ByVal entry As String, ByVal value As Object)
            If [ReadOnly] Then Throw New InvalidOperationException("The profile is read-only: " & Name)

            Dim doc As XDocument = Load()
            Dim sectionElement As XElement = Find(doc.Root, "section", section)
            If sectionElement Is Nothing Then
                sectionElement = New XElement("section", New XAttribute("name", section))
                doc.Root.Add(sectionElement)
            End If
            Dim entryElement As XElement = Find(sectionElement, "entry", entry)
            If entryElement Is Nothing Then
                entryElement = New XElement("entry", New XAttribute("name", entry))
                sectionElement.Add(entryElement)
            End If
            entryElement.Value = Convert.ToString(value, Globalization.CultureInfo.InvariantCulture)

            Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(Name)))
            doc.Save(Name)
        End Sub

        Public Overrides Sub RemoveEntry(ByVal section As String, ByVal entry As String)
            If [ReadOnly] Then Throw New InvalidOperationException("The profile is read-only: " & Name)

            Dim doc As XDocument = Load()
            Dim entryElement As XElement = Find(Find(doc.Root, "section", section), "entry", entry)
            If entryElement Is Nothing Then Return
            entryElement.Remove()
            doc.Save(Name)
        End Sub

        Private Function Load() As XDocument
            If File.Exists(Name) Then Return XDocument.Parse(File.ReadAllText(Name))
            Return New XDocument(New XElement("profile"))
        End Function

        ''' <summary> The child element with the given tag and name attribute, or Nothing. </summary>
        Private Shared Function Find(ByVal parent As XElement, ByVal tag As String, ByVal name As String) As XElement
            If parent Is Nothing Then Return Nothing
            Return parent.Elements(tag).FirstOrDefault(Function(e) CStr(e.Attribute("name")) = name)
        End Function

    End Class

End Namespace
