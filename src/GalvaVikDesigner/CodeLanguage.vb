''' <summary>
''' The language of the generated code. DesignerSettings stores the member name, so renaming a
''' member leaves a stored value unread.
''' </summary>
Public Enum CodeLanguage
    VB
    CSharp
    JScript
End Enum
