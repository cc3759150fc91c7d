' Pairs a code with a name for list entries, both fixed at construction.
Namespace Common
	Public Class ComboData

		Private ListCode As String
		Private ListName As String

		Sub New(ByVal inCode As String, ByVal inName As String)
			ListCode = inCode
			ListName = inName
		End Sub

		Public ReadOnly Property CodeData() As String
			Get
				Return ListCode
			End Get
		End Property

		Public ReadOnly Property NameData() As String
			Get
				Return ListName
			End Get
		End Property

		''' <summary>
		''' Lists showing items via ToString display the code, not the name.
		''' </summary>
		Public Overrides Function ToString() As String
			Return ListCode
		End Function

	End Class
End Namespace
