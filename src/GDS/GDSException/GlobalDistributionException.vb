Namespace GDS.GDSException
	''' <summary>
	''' Thrown by the GDS classes. Takes the stack trace where it was made, and its message tells
	''' the Origin that the thrower sets.
	''' </summary>
	Public Class GlobalDistributionException
		Inherits Exception

		Public Property Origin As String

		Public Sub New(ByVal stackTrace As String)
			MyBase.New(stackTrace)
		End Sub

		Public Overrides ReadOnly Property Message() As String
			Get
				Return String.Format("Error in {0}{1}{2}", Origin, Environment.NewLine, MyBase.Message)
			End Get
		End Property
	End Class
End Namespace
