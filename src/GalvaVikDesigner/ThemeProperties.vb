''' <summary>
''' One theme as SharedUtils.GetAvailableThemes lists it: its name, whether the licence enables it,
''' its edition, and whether it is the selected theme.
''' </summary>
Public Class ThemeProperties

    Private _checked As Boolean
    Private ReadOnly _name As String
    Private ReadOnly _enabled As Boolean
    Private ReadOnly _edition As String

    Public Sub New(ByVal checked As Boolean, ByVal name As String, ByVal enabled As Boolean, ByVal edition As String)
        _checked = checked
        _name = name
        _enabled = enabled
        _edition = edition
    End Sub

    Public Property Checked() As Boolean
        Get
            Return _checked
        End Get
        Set(ByVal value As Boolean)
            _checked = value
        End Set
    End Property

    Public ReadOnly Property Name() As String
        Get
            Return _name
        End Get
    End Property

    Public ReadOnly Property Enabled() As Boolean
        Get
            Return _enabled
        End Get
    End Property

    Public ReadOnly Property Edition() As String
        Get
            Return _edition
        End Get
    End Property

End Class
