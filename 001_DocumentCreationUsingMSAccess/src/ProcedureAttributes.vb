''' <summary>
''' Finds one procedure's metadata record in the collection returned by the Access-side
''' "ProcedureAttributes" call and exposes its fields through typed accessors. The constructor
''' matches the given name against either the Name or the FriendlyName field and keeps the first
''' matching item. Each accessor then indexes that item by the Attribute enum through
''' AttributeValue, which reports an error and returns an empty string when no item was found.
''' </summary>
Friend Class ProcedureAttributes

	Friend Enum Attribute
		''' <summary>
		''' Enum values start at 1 and are used directly as indexes into the matched item.
		''' </summary>
		Name = 1
		FriendlyName
		ObjectType
		ObjectName
		UseDatasheet
		Application
		Records
		Author
		DateCreated
		Accessibility
		SaveDoc
		Category
	End Enum

	''' <summary>
	''' Untyped and late-bound; stays Nothing when no item matches the name.
	''' </summary>
	Friend Attributes = Nothing

	Private _usedName As String

	Friend Sub New(name As String, Optional useFriendlyName As Boolean = False)
		_usedName = name
		Try
			Dim index As Attribute = Attribute.Name
			If useFriendlyName Then index = Attribute.FriendlyName

			Dim collection As Object = AccessHelper.Run("ProcedureAttributes")
			' Count and Item are invoked through reflection on the returned collection, walking
			' positions 1 to Count.
			For i = 1 To CInt(collection.GetType().InvokeMember("Count", Reflection.BindingFlags.InvokeMethod, Nothing, collection, Nothing))
				Dim dummy() As Object = {i}
				Dim item As Object = collection.GetType().InvokeMember("Item", Reflection.BindingFlags.InvokeMethod, Nothing, collection, dummy)
				' The first match wins, so later items with the same name are ignored.
				If item(index) = name Then
					Attributes = item : Exit For
				End If
			Next i
		Catch ex As Exception
			ReportError(ex, , , , _usedName)
		End Try
	End Sub

	Friend Function Name() As String
		Return AttributeValue(Attribute.Name)
	End Function

	Friend Function FriendlyName() As String
		Return AttributeValue(Attribute.FriendlyName)
	End Function

	Friend Function ObjectType() As Microsoft.Office.Interop.Access.AcObjectType
		Dim objectTypeName As String = AttributeValue(Attribute.ObjectType)
		Select Case objectTypeName
			Case "acForm"
				Return Microsoft.Office.Interop.Access.AcObjectType.acForm
			Case "acTable"
				Return Microsoft.Office.Interop.Access.AcObjectType.acTable
			Case "acQuery"
				Return Microsoft.Office.Interop.Access.AcObjectType.acQuery
			Case Else
				' Empty or unrecognised type names fall back to acDefault.
				Return Microsoft.Office.Interop.Access.AcObjectType.acDefault
		End Select
	End Function

	Friend Function ObjectName() As String
		Return AttributeValue(Attribute.ObjectName)
	End Function

	Friend Function UseDatasheet() As Boolean
		' Unlike SaveDoc, Boolean.Parse throws on empty or non-boolean text instead of returning
		' False.
		Return Boolean.Parse(AttributeValue(Attribute.UseDatasheet))
	End Function

	Friend Function Application() As String
		Return AttributeValue(Attribute.Application)
	End Function

	Friend Function Records() As DocumentProcessCreatorCore.ProcessRecord
		' Converts the stored member name of ProcessRecord to its value; text that is not a member
		' name throws.
		Return CInt([Enum].Parse(GetType(DocumentProcessCreatorCore.ProcessRecord), AttributeValue(Attribute.Records)))
	End Function

	Friend Function Author() As String
		Return AttributeValue(Attribute.Author)
	End Function

	Friend Function DateCreated() As String
		Return AttributeValue(Attribute.DateCreated)
	End Function

	Friend Function SaveDoc() As Boolean
		Dim save As Boolean = False
		Boolean.TryParse(AttributeValue(Attribute.SaveDoc), save)

		Return save
	End Function

	Friend Function Accessibility() As String
		Return AttributeValue(Attribute.Accessibility)
	End Function

	Friend Function Category() As String
		Return AttributeValue(Attribute.Category)
	End Function

	Friend Function AttributeValue(attributeIndex As Attribute) As String
		Dim value As String = String.Empty

		Try
			value = Attributes(attributeIndex)
		Catch ex As Exception
			' The report names the procedure and the field index that failed.
			ReportError(ex, , , , "Procedure: " & _usedName & "; attributeIndex = " & attributeIndex.ToString)
		End Try

		Return value
	End Function

End Class
