' Supplies the tab names for the page root and chooses its prototype file by IsMaster: Master Page
' Root.xml or Standard Page Root.xml.
Option Strict Off
Option Explicit On

Imports System.IO


Public Class RootLayout
	Inherits BaseLayout
	
	Public Overrides Property TabsList() As System.Collections.ArrayList
		Get
			' Cached after the first build. Header, Menu and Panels lead, and Footer, GEN and ASPX
			' close the list; when IsMaster is False, ThirdParty and then PageButtons sit between
			' Panels and Footer.
			If _tabsList Is Nothing Then
				Dim tabs As New System.Collections.ArrayList
				
				tabs.Add("Header")
                   tabs.Add("Menu")
                   
                   tabs.Add("Panels")
                   

				If IsMaster = False Then
					tabs.Add("ThirdParty")
				End If
				
				If IsMaster = False Then
					tabs.Add("PageButtons")
				End If
				
				tabs.Add("Footer")
				tabs.Add("GEN")
				tabs.Add("ASPX")
				_tabsList = tabs
			End If
			
			Return _tabsList
		End Get
		Set(ByVal Value As System.Collections.ArrayList)
			MyBase.TabsList = Value
		End Set
	End Property
	
	Public Sub New(ByVal dataLayout As DataLayout)
		MyBase.New(dataLayout)
	End Sub
	
	Public Overrides Function GetPrototype() As DataLayout
           Dim path As String

           ' Read on every call, unlike TabsList, which keeps the list built from IsMaster at its
           ' first read.
           If Me.IsMaster Then
               path = SharedUtils.GetCombinedPath("LayoutDefinition", "Prototype", "Master Page Root.xml")
           Else
               path = SharedUtils.GetCombinedPath("LayoutDefinition", "Prototype", "Standard Page Root.xml")
           End If
		Dim prototypeLayout As DataLayout = DataLayout.GetFromXML(path)
		Return prototypeLayout
	End Function
End Class
