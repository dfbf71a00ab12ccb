''' <summary>
''' Carries a value string and a temporary string as a plain XML-serializable data holder.
''' </summary>
<Serializable(), _
System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"), _
System.Diagnostics.DebuggerStepThrough(), _
System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class DataType
    Private valueField As String

    Private tempStringField As String

    ''' <summary>
    ''' Both fields start empty, matching their DefaultValue("") attributes, so XmlSerializer leaves
    ''' them out of the XML until they hold something non-empty.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        Me.valueField = ""
        Me.tempStringField = ""
    End Sub

    <System.ComponentModel.DefaultValueAttribute("")> _
    Public Property Value() As String
        Get
            Return Me.valueField
        End Get
        Set(ByVal value As String)
            Me.valueField = value
        End Set
    End Property

    <System.ComponentModel.DefaultValueAttribute("")> _
    Public Property TempString() As String
        Get
            Return Me.tempStringField
        End Get
        Set(ByVal value As String)
            Me.tempStringField = value
        End Set
    End Property
End Class
