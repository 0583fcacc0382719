' Stand-in for the shared mail-room helpers (Kofax.Mailroom.Common: the configuration-set message and
' the web-help registry path) and the online-learning publisher (Kofax.Mailroom.NewSamples), which
' writes an export file describing the project's classifiers into the project's online-learning folder.
Imports Kofax.Cascade.Project

Namespace Kofax.Mailroom.Common

    Public NotInheritable Class ConfigurationSetHelper
        ''' Returns a warning and sets reportIt when the project was built for another configuration
        ''' set than the one active on the server; "" and False when they agree.
        Public Shared Function GetConfigSetLogMessage(currentConfigSet As String, projectConfigSet As String, ByRef reportIt As Boolean) As String
            Dim server = If(currentConfigSet, "").Trim()
            Dim project = If(projectConfigSet, "").Trim()
            reportIt = Not String.Equals(server, project, StringComparison.OrdinalIgnoreCase)
            If Not reportIt Then Return ""
            Return String.Format("The project's active configuration set ""{0}"" differs from the server's active configuration set ""{1}"". The project will run with ""{1}"".",
                                 If(project = "", "(none)", project), If(server = "", "(none)", server))
        End Function
    End Class

    Public Module modMain
        ''' Registry key (below HKEY_CURRENT_USER) that holds the help root of the product section.
        Public Function GetWebHelpRegistryPath(regSection As String) As String
            Dim section = If(regSection, "").Trim("\"c)
            If Not section.StartsWith("SOFTWARE\", StringComparison.OrdinalIgnoreCase) Then section = "SOFTWARE\" & section
            Return section & "\WebHelp"
        End Function
    End Module

End Namespace

Namespace Kofax.Mailroom.NewSamples

    Public NotInheritable Class OnlineLearningPublisher
        ''' Writes <project name>.olexport.xml into project.OLPath: the project, its classifiers and
        ''' classes, for the learning module in the server. Throws when that is not possible.
        Public Shared Sub Publish(project As CscProject)
            If project Is Nothing Then Throw New ArgumentNullException(NameOf(project))
            If String.IsNullOrEmpty(project.FileName) Then Throw New InvalidOperationException("No project is loaded.")
            Dim folder = project.OLPath
            If String.IsNullOrEmpty(folder) Then Throw New InvalidOperationException("The project has no online-learning folder.")
            If Not Directory.Exists(folder) Then Throw New DirectoryNotFoundException(String.Format("The online-learning folder '{0}' does not exist.", folder))
            Dim classifiers As New XElement("Classifiers")
            For Each c In {New With {.Kind = "Layout", .Cls = project.GetTopLevelLayoutClassifier()},
                           New With {.Kind = "Content", .Cls = project.GetTopLevelContentClassifier()}}
                If c.Cls Is Nothing OrElse String.IsNullOrEmpty(c.Cls.ClassifierFilename) Then Continue For
                classifiers.Add(New XElement("Classifier", New XAttribute("kind", c.Kind), New XAttribute("file", c.Cls.ClassifierFilename),
                                             New XAttribute("exists", File.Exists(c.Cls.ClassifierFilename))))
            Next
            Dim classes As New XElement("Classes")
            For i = 0 To project.ClassCount - 1
                classes.Add(New XElement("Class", New XAttribute("name", project.ClassByIndex(i).Name)))
            Next
            Dim doc As New XElement("OnlineLearningExport",
                                    New XAttribute("project", project.FileName),
                                    New XAttribute("checkSum", project.ProjectCheckSum),
                                    New XAttribute("dynamicClassifiersInServer", project.ClassificationOnlineLearning.IsUseDynamicClassifiersInServerActive()),
                                    New XAttribute("published", DateTime.UtcNow.ToString("o")),
                                    classifiers, classes)
            doc.Save(Path.Combine(folder, Path.GetFileNameWithoutExtension(project.FileName) & ".olexport.xml"))
        End Sub
    End Class

End Namespace
