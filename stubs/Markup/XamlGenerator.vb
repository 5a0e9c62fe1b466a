' Stand-in for Silverlight's markup compile: gives each .xaml with x:Class its partial class, a field
' for each x:Name or Name typed as its element, and InitializeComponent, which loads the .xaml
' resource through Application.LoadComponent and sets those fields.
Imports System.Text
Imports System.Xml.Linq
Imports Microsoft.CodeAnalysis
Imports Microsoft.CodeAnalysis.Diagnostics

<Generator(LanguageNames.VisualBasic)>
Public Class XamlGenerator
    Implements IIncrementalGenerator

    Private Const XamlNamespace = "http://schemas.microsoft.com/winfx/2006/xaml"

    Public Sub Initialize(context As IncrementalGeneratorInitializationContext) Implements IIncrementalGenerator.Initialize
        Dim files = context.AdditionalTextsProvider.Where(Function(file) file.Path.EndsWith(".xaml")).
            Combine(context.AnalyzerConfigOptionsProvider.Combine(context.CompilationProvider))
        context.RegisterSourceOutput(files, Sub(output, input) Generate(output, input.Left, input.Right.Left, input.Right.Right))
    End Sub

    Private Shared Sub Generate(output As SourceProductionContext, file As AdditionalText, options As AnalyzerConfigOptionsProvider, compilation As Compilation)
        Dim root = XElement.Parse(file.GetText().ToString())
        Dim className = root.Attribute(XName.Get("Class", XamlNamespace))?.Value
        If className Is Nothing Then Return
        Dim projectDirectory As String = Nothing
        options.GlobalOptions.TryGetValue("build_property.MSBuildProjectDirectory", projectDirectory)
        Dim path = file.Path.Substring(projectDirectory.Length + 1).Replace("\"c, "/"c)
        Dim fields As New StringBuilder(), lookups As New StringBuilder()
        For Each element In root.Descendants()
            Dim name = If(element.Attribute(XName.Get("Name", XamlNamespace)), element.Attribute("Name"))?.Value
            Dim type = ElementType(element, compilation)
            If name Is Nothing OrElse type Is Nothing Then Continue For
            ' Fields here are plain Friend fields, unlike Silverlight's generated code, which
            ' declares them Friend WithEvents.
            fields.AppendLine($"    Friend {name} As Global.{type}")
            lookups.AppendLine($"        Me.{name} = CType(Me.FindName(""{name}""), Global.{type})")
        Next
        ' InitializeComponent here loads the resource again on every call, unlike Silverlight's
        ' generated method, which keeps a _contentLoaded flag and returns after the first load.
        output.AddSource(path.Replace("/"c, "_"c) & ".g.vb",
$"Partial Class {className}
{fields}
    Public Sub InitializeComponent()
        Global.System.Windows.Application.LoadComponent(Me, New Global.System.Uri(""/{compilation.AssemblyName};component/{path}"", Global.System.UriKind.Relative))
{lookups}    End Sub
End Class
")
    End Sub

    Private Shared Function ElementType(element As XElement, compilation As Compilation) As String
        Dim ns = element.Name.NamespaceName
        Dim candidates = If(ns.StartsWith("clr-namespace:"), {ns.Substring(14).Split(";"c)(0)},
                         If(ns = "http://schemas.telerik.com/2008/xaml/presentation", {"Telerik.Windows.Controls"}, {"System.Windows.Controls", "System.Windows"}))
        Return candidates.Select(Function(c) c & "." & element.Name.LocalName).FirstOrDefault(Function(t) compilation.GetTypeByMetadataName(t) IsNot Nothing)
    End Function
End Class
