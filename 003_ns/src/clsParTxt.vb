''' <summary>
''' classe ndPar contiene le nuove classi espanse
''' </summary>
''' <remarks></remarks>
Public Module ndPar
	Public Class clsParTxt
		Inherits ns.clsParTxt

		'aggiungo l'ereditarieta
	End Class
	''' <summary>
	''' Constructors are not inherited in Visual Basic, so each base constructor used must be
	''' redeclared and forwarded.
	''' </summary>
	Public Class clsParMdb
		Inherits ns.clsParMdb

		Public Sub New(ByVal fileName As String)
			MyBase.New(fileName)
		End Sub

		Public Sub New(ByVal fileName As String, ByVal cnString As String)
			MyBase.New(fileName, cnString)
		End Sub
	End Class

    Public Class frmParTxt
        Inherits ns.frmParTxt

        Public Sub New(ByVal txtPar As ns.clsParTxt)
            MyBase.New(txtPar)
        End Sub
    End Class
End Module
