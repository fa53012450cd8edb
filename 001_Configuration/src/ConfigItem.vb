''' <summary>
''' Holds one configuration entry made of a section, a key, a numeric key id and a value of any
''' type, set only by the constructor and read back through read-only properties.
''' </summary>
Public Class ConfigItem
	Private m_Section As String
	Private m_Key As String
	Private m_KeyId As Integer
	Private m_Value As Object

	''' <summary>
	''' Arguments are stored as given, with no checks.
	''' </summary>
	Public Sub New(section As String, key As String, keyId As Integer, value As Object)
		m_Section = section
		m_Key = key
		m_KeyId = keyId
		m_Value = value
	End Sub
	Public ReadOnly Property Section() As String
		Get
			Return m_Section
		End Get
	End Property

	Public ReadOnly Property Key() As String
		Get
			Return m_Key
		End Get
	End Property

    Public ReadOnly Property Value() As Object
		Get
			Return m_Value
		End Get
	End Property

	Public ReadOnly Property KeyId() As Integer
		Get
			Return m_KeyId
		End Get
	End Property
End Class
