''' <summary>
''' Stores ConfigItem entries in a CollectionBase list. Each Add overload wraps its arguments in a
''' new ConfigItem and returns that entry's index. Any omitted section or key becomes an empty
''' string, an omitted id becomes -1, and an omitted value becomes Nothing. IConfigListEnumerator
''' walks the list through Item.
''' </summary>
Public Class ConfigList
	Inherits CollectionBase

    Public Function Add(section As String, key As String, keyId As Integer, value As Object) As Integer
        Return InnerList.Add(New ConfigItem(section, key, keyId, value))
    End Function

    Friend Function Add(section As String, key As String) As Integer
        Return InnerList.Add(New ConfigItem(section, key, -1, Nothing))
    End Function

    ''' <summary>
    ''' A call with two String arguments binds to the (section, key) overload, so a string value
    ''' needs an Object-typed argument to reach this one.
    ''' </summary>
    Friend Function Add(key As String, value As Object) As Integer
        Return InnerList.Add(New ConfigItem("", key, -1, value))
    End Function

    Public Function Add(section As String, key As String, value As Object) As Integer
        Return InnerList.Add(New ConfigItem(section, key, -1, value))
    End Function

    ''' <summary>
    ''' A single String argument binds here rather than to Add(value As Object).
    ''' </summary>
    Friend Function Add(section As String) As Integer
        Return InnerList.Add(New ConfigItem(section, "", -1, Nothing))
    End Function

    Friend Function Add(value As Object) As Integer
        Return InnerList.Add(New ConfigItem("", "", -1, value))
    End Function

	Default Public ReadOnly Property Item(index As Integer) As ConfigItem
		Get
			' With three items, indexes 0 to 2 return entries, while -1 or 3 return Nothing
			' instead of throwing.
			If index < 0 Or index > List.Count - 1 Then Return Nothing
			Return CType(InnerList.Item(index), ConfigItem)
		End Get
	End Property

	Public Function GetEnumerator() As IConfigListEnumerator
		Return New IConfigListEnumerator(Me)
	End Function
End Class
