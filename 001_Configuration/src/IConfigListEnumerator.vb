''' <summary>
''' Steps through a ConfigList by position, starting just before the first item. MoveNext moves
''' forward and stops once the list's indexer returns Nothing. Section, Key, KeyId and Value read
''' the current item, so they need a prior MoveNext that returned True.
''' </summary>
Public Class IConfigListEnumerator
	Implements IEnumerator

	Private m_ConfigList As ConfigList
	Private m_Index As Integer

	Public Sub New(configList As ConfigList)
		m_ConfigList = configList
		Reset()
	End Sub

	Public ReadOnly Property Section() As String
		Get
			Return m_ConfigList(m_Index).Section
		End Get
	End Property

	Public ReadOnly Property Key() As String
		Get
			Return m_ConfigList(m_Index).Key
		End Get
	End Property

	Public ReadOnly Property KeyId() As Integer
		Get
			Return m_ConfigList(m_Index).KeyId
		End Get
	End Property

	Public ReadOnly Property Value() As Object
		Get
			Return m_ConfigList(m_Index).Value
		End Get
	End Property

	Public ReadOnly Property Current() As Object Implements System.Collections.IEnumerator.Current
		Get
			Return m_ConfigList(m_Index)
		End Get
	End Property

	Public Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext
		m_Index += 1
		' With two items, indexes 0 and 1 return True, and index 2 returns False.
		Return m_ConfigList(m_Index) IsNot Nothing
	End Function

	Public Sub Reset() Implements System.Collections.IEnumerator.Reset
		' Starting at -1 makes the first MoveNext land on index 0.
		m_Index = -1
	End Sub
End Class
