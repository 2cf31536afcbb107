' Keeps an ordered list of R_ContextMenuItem objects with typed add, index and remove-by-name
' members, and raises OnChange once the list has been cleared. Its ICustomTypeDescriptor members
' forward to TypeDescriptor, except the filtered GetProperties overload, which reports no
' properties at all. Option Compare Text makes the name match in Remove case-insensitive.
Option Compare Text

Imports System.ComponentModel
Imports Telerik.WinControls.UI

Public Class R_ContextMenuItemCollection
	Inherits CollectionBase
	Implements ICustomTypeDescriptor

	Public Delegate Sub OnChangeEventHandler(piIndex As Integer, poValue As Object)
	''' <summary>
	''' In the code shown, this is raised only from OnClearComplete, with index -1 and no value.
	''' </summary>
	Public Event OnChange As OnChangeEventHandler

	''' <summary>
	''' Add Methode
	''' </summary>
	Public Overridable Function Add(ByVal poValue As R_ContextMenuItem) As Integer
		' List.Add returns the zero-based position of the new item, which is the value returned
		' here.
		Return List.Add(poValue)
	End Function

	''' <summary>
	''' Index property
	''' </summary>
	Default Public ReadOnly Property Item(piIndex As Integer) As R_ContextMenuItem
		Get
			' An index outside 0 to Count-1 makes List throw. The cast returns the stored element
			' as R_ContextMenuItem.
			Return CType(List.Item(piIndex), R_ContextMenuItem)
		End Get
	End Property

	''' <summary>
	''' Removes only the first item whose Name matches, ignoring case. If no item matches, the list
	''' is left unchanged.
	''' </summary>
	Public Overridable Sub Remove(ByVal pcName As String)
		Dim loItem As R_ContextMenuItem

		For Each loItem In List
			If loItem.Name = pcName Then
				List.Remove(loItem)
				' Leaving the loop right after Remove keeps the enumerator from moving on over a
				' list it has just changed.
				Exit For
			End If
		Next

	End Sub

	Protected Overrides Sub OnClearComplete()
		MyBase.OnClearComplete()

		' The -1 index and Nothing value tell handlers that the whole list was emptied, not one
		' entry.
		RaiseEvent OnChange(-1, Nothing)
	End Sub

	Public Function GetAttributes() As AttributeCollection Implements ICustomTypeDescriptor.GetAttributes
		' Passing True makes TypeDescriptor skip this type's own ICustomTypeDescriptor, so the
		' call does not come back into these methods.
		Return TypeDescriptor.GetAttributes(Me, True)
	End Function

	Public Function GetClassName() As String Implements ICustomTypeDescriptor.GetClassName
		Return TypeDescriptor.GetClassName(Me, True)
	End Function

	Public Function GetComponentName() As String Implements ICustomTypeDescriptor.GetComponentName
		Return TypeDescriptor.GetComponentName(Me, True)
	End Function

	Public Function GetConverter() As TypeConverter Implements ICustomTypeDescriptor.GetConverter
		Return TypeDescriptor.GetConverter(Me, True)
	End Function

	Public Function GetDefaultEvent() As EventDescriptor Implements ICustomTypeDescriptor.GetDefaultEvent
		Return TypeDescriptor.GetDefaultEvent(Me, True)
	End Function

	Public Function GetDefaultProperty() As PropertyDescriptor Implements ICustomTypeDescriptor.GetDefaultProperty
		Return TypeDescriptor.GetDefaultProperty(Me, True)
	End Function

	Public Function GetEditor(ByVal editorBaseType As System.Type) As Object Implements ICustomTypeDescriptor.GetEditor
		Return TypeDescriptor.GetEditor(Me, editorBaseType, True)
	End Function

	Public Function GetEvents() As EventDescriptorCollection Implements ICustomTypeDescriptor.GetEvents
		Return TypeDescriptor.GetEvents(Me, True)
	End Function

	Public Function GetEvents(ByVal attributes() As System.Attribute) As EventDescriptorCollection Implements ICustomTypeDescriptor.GetEvents
		Return TypeDescriptor.GetEvents(Me, attributes, True)
	End Function

	Public Function GetProperties() As PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties
		Return TypeDescriptor.GetProperties(Me, True)
	End Function

	Public Function GetProperties(ByVal attributes() As System.Attribute) As PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties
		' An empty collection means any caller that filters by attributes sees no properties on
		' this object.
		Dim lpdc As PropertyDescriptorCollection = New PropertyDescriptorCollection(Nothing)
		Return lpdc
	End Function

	Public Function GetPropertyOwner(ByVal pd As PropertyDescriptor) As Object Implements ICustomTypeDescriptor.GetPropertyOwner
		Return Me
	End Function

End Class
