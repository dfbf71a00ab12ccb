Imports Microsoft.SharePoint
Imports Microsoft.SharePoint.Administration
Imports SPForDesigner

''' <summary>
''' Plays the host's part: a web application serving the site folder given, a feature named
''' "&lt;app&gt;_Deploy" whose parent it is, and its activation. Prints the web.config
''' modifications the web application then holds.
''' </summary>
Module Program

    Sub Main(ByVal args() As String)
        If args.Length <> 2 Then
            Console.Error.WriteLine("usage: SPForDesignerExample.exe <site folder> <application name>")
            Environment.Exit(2)
        End If

        Dim webApp As New SPWebApplication(New Uri("http://localhost/"), IO.Path.GetFullPath(args(0)))
        SPWebService.ContentService.Add(webApp)
        Dim feature As New SPFeature(New SPFeatureDefinition(args(1) & "_Deploy"), webApp)
        Call New FinishDesignerDeployment().FeatureActivated(New SPFeatureReceiverProperties(feature))

        For Each modification As SPWebConfigModification In webApp.WebConfigModifications
            Console.WriteLine(modification.Type.ToString() & " " & modification.Path & " " & modification.Name & " = " & modification.Value)
        Next
    End Sub

End Module
