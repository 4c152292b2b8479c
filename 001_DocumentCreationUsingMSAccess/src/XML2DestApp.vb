' Builds an XML description of an Access object and the controls given for it. CreateXDocument
' makes a root element named after the object type that carries the object name, then adds one
' Control element per AccessControl in list order.
Imports System.Xml.Linq

Module XML2DestApp

    ''' <summary>
    ''' objectTypeName becomes an element name, so it must be a valid XML name or the XElement
    ''' constructor throws.
    ''' </summary>
    Friend Function CreateXDocument(objectName As String,
                                    objectTypeName As String,
                                    _elements As List(Of AccessControl)) As XDocument

        ' Create a new XML document to capture user interface information
        Dim document = New XDocument(New XDeclaration("1.0", "UTF-8", "yes"))

        ' Add a root node
        Dim rootElement As XElement = New XElement(objectTypeName,
                                                    New XAttribute("n", objectName))
        document.Add(rootElement)

        ' Save the list of the important UI elements
        For Each element In _elements
            Dim elementNode = New XElement("Control",
                                           New XAttribute("n", element.ToString),
                                           New XAttribute("ControlType", element.Type),
                                           New XAttribute("Icon", element.IconName))

            ' Controls of type 112 also carry their columns in CDATA as name,caption,bookmark
            ' triples joined by semicolons. For example, columns (ID, Id, 1) and (Nm, Name, 2)
            ' give ID,Id,1;Nm,Name,2 once the final semicolon is trimmed, and an empty column list
            ' gives an empty string.
            If element.ControlType = 112 Then
                Dim columns = String.Empty
                For Each column In element.Columns
                    columns &= column.Name & "," & column.Caption & "," & column.Bookmark & ";"
                Next
                columns = columns.TrimEnd(";"c)
                elementNode.Add(New XElement("Columns", New XCData(columns)))
            End If

            If element.IsMultiSelect Then elementNode.Add(New XAttribute("MultiSelect", "1"))

            If Not String.IsNullOrEmpty(element.Tag) Then elementNode.Add(New XAttribute("Tag", element.Tag))
            If Not String.IsNullOrEmpty(element.Caption) Then elementNode.Add(New XAttribute("Caption", element.Caption))

            If element.Width Then elementNode.Add(New XAttribute("Width", element.Width))
            If element.Height Then elementNode.Add(New XAttribute("Height", element.Height))
            ' Bookmark is written for every control, while the attributes above it are added only
            ' under their conditions.
            elementNode.Add(New XAttribute("Bookmark", element.Bookmark))

            rootElement.Add(elementNode)
        Next

        Return document
    End Function

End Module
