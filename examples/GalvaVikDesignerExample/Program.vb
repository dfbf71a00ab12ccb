Imports GalvaVik.Designer
Imports GalvaVik.Designer.Cdf

''' <summary>
''' Reads a layout definition file and a component definition file, and prints each layout with
''' its layout manager's tabs and each compositor with its type.
''' </summary>
Module Program

    Sub Main(ByVal args() As String)
        If args.Length <> 2 Then
            Console.Error.WriteLine("usage: GalvaVikDesignerExample.exe <layout definition file> <component definition file>")
            Environment.Exit(2)
        End If

        For Each layout As DataLayout In LayoutDefinition.GetFromXML(args(0)).Layout
            Dim tabs As ArrayList = layout.LayoutManager(False, False, False).TabsList
            Console.WriteLine("Layout " & layout.Name & " (" & layout.Type.ToString() & "): " & String.Join(", ", tabs.ToArray()))
        Next

        For Each compositor As ComponentAttributeGroup In New ComponentDefinition(args(1)).GetCompositors()
            Console.WriteLine("Compositor " & compositor.Name & ": " & compositor.Type)
        Next
    End Sub

End Module
