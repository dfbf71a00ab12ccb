' Subclasses BaseCustomError with a single constructor that hands the given message to the base
' unchanged.
Option Strict On

Imports Microsoft.VisualBasic
Imports System
Imports BaseClasses
Imports BaseClasses.Utils

Public Class CustomError
	Inherits BaseCustomError

#Region "Construction"

	Public Sub New(ByVal message As String)
		MyBase.New(message)
	End Sub

#End Region

End Class
