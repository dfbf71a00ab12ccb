''' <summary>Represents the layout type BlankPanel.</summary>
Public Class BlankPanelLayout : Inherits BaseLayout

    Public Sub New(ByVal dataLayout As DataLayout)
        MyBase.New(dataLayout)
    End Sub

    ''' <summary>
    ''' The getter builds the list only while _tabsList is Nothing and then caches it. Later changes
    ''' to IsMaster or ParentDataLayout leave the cached list unchanged.
    ''' </summary>
    Public Overrides Property TabsList() As ArrayList
        Get
            If _tabsList Is Nothing Then
                If Me.ParentDataLayout Is Nothing Then
                    Dim tabs As ArrayList = New ArrayList
                    ' A master layout skips "Panels" and "ThirdParty", so it ends up with only GEN
                    ' and ASPX.
                    If Not Me.IsMaster Then
                        tabs.Add("Panels") 'such as record and table panel
                        tabs.Add("ThirdParty")
                    End If
                    tabs.Add("GEN")
                    tabs.Add("ASPX")
                    _tabsList = tabs
                Else
                    ' This layout's flags are passed to the parent's LayoutManager, which writes
                    ' them onto the parent's cached manager before its TabsList is copied here.
                    Dim layoutMgr As BaseLayout = Me.ParentDataLayout.LayoutManager(Me.IsMaster, Me.IsInsideRecordPanel, Me.IsInsideTablePanel)
                    _tabsList = layoutMgr.TabsList
                End If
            End If
            Return _tabsList
        End Get
        Set(ByVal Value As ArrayList)
            ' The setter writes into the same _tabsList field, so a non-Nothing assigned list
            ' skips the computation in the getter.
            MyBase.TabsList = Value
        End Set
    End Property

    Public Overrides Function GetPrototype() As DataLayout
        Dim xmlFile As String = _
            SharedUtils.GetCombinedPath( _
            "LayoutDefinition", _
            "Prototype", _
            "Empty Panel.xml")
        ' The file is read and deserialized again on each call, so each call returns a separate
        ' DataLayout instance.
        Return GalvaVik.Designer.DataLayout.GetFromXML(xmlFile)
    End Function

End Class
