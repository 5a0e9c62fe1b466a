' Stand-in for Silverlight's XAML parser behind Application.LoadComponent. It builds what a .xaml
' resource describes onto an existing root object; a property that no member stands for is layout for
' a renderer that is not rebuilt and is passed over.
Imports System.Reflection
Imports System.Windows.Markup
Imports System.Xml.Linq

Namespace System.Windows

    Friend Module XamlLoader
        Private Const XamlNamespace = "http://schemas.microsoft.com/winfx/2006/xaml"
        Private ReadOnly ClrNamespaces As New Dictionary(Of String, String()) From {
            {"http://schemas.microsoft.com/winfx/2006/xaml/presentation", {"System.Windows.Controls", "System.Windows"}},
            {"http://schemas.telerik.com/2008/xaml/presentation", {"Telerik.Windows.Controls"}}}

        Public Sub Load(component As Object, resourceLocator As Uri)
            Dim parts = resourceLocator.OriginalString.TrimStart("/"c).Split({";component/"}, 2, StringSplitOptions.None)
            Dim asm = Assembly.Load(parts(0))
            For Each reference In asm.GetReferencedAssemblies()
                Assembly.Load(reference)
            Next
            Using stream = asm.GetManifestResourceStream(parts(1))
                If stream Is Nothing Then Throw New IO.IOException("No resource " & resourceLocator.OriginalString)
                Build(component, XElement.Load(stream), component)
            End Using
        End Sub

        Friend Function ContentProperty(type As Type) As PropertyInfo
            Dim attribute = type.GetCustomAttribute(Of ContentPropertyAttribute)(True)
            Return If(attribute Is Nothing, Nothing, type.GetProperty(attribute.Name))
        End Function

        Private Sub Build(target As Object, element As XElement, root As Object)
            For Each attribute In element.Attributes().Where(Function(a) Not a.IsNamespaceDeclaration)
                Dim ns = attribute.Name.NamespaceName, name = attribute.Name.LocalName
                If name = "Name" AndAlso (ns = "" OrElse ns = XamlNamespace) Then
                    If TypeOf root Is FrameworkElement Then CType(root, FrameworkElement).NameScope(attribute.Value) = target
                    SetMember(target, name, attribute.Value, root)
                ElseIf name.Contains("."c) Then
                    Dim owner = FindType(If(ns = "", element.GetDefaultNamespace().NamespaceName, ns), name.Split("."c)(0))
                    Dim setter = owner?.GetMethod("Set" & name.Split("."c)(1))
                    setter?.Invoke(Nothing, {target, ConvertValue(attribute.Value, setter.GetParameters()(1).ParameterType, target)})
                ElseIf ns = "" Then
                    SetMember(target, name, attribute.Value, root)
                End If
            Next
            Dim content = ContentProperty(target.GetType())
            For Each child In element.Elements()
                Dim name = child.Name.LocalName
                If Not name.Contains("."c) Then
                    Add(target, content, Create(child, target, root), child)
                ElseIf target.GetType().GetProperty(name.Split("."c)(1)) IsNot Nothing Then
                    For Each item In child.Elements()
                        Add(target, target.GetType().GetProperty(name.Split("."c)(1)), Create(item, target, root), item)
                    Next
                End If
            Next
            Dim text = String.Concat(element.Nodes().OfType(Of XText)().Select(Function(t) t.Value)).Trim()
            If text <> "" Then content.SetValue(target, text)
        End Sub

        Private Function Create(element As XElement, parent As Object, root As Object) As Object
            Dim type = FindType(element.Name.NamespaceName, element.Name.LocalName)
            If type Is Nothing Then Throw New InvalidOperationException("Unknown element " & element.Name.ToString())
            Dim created = Activator.CreateInstance(type)
            If TypeOf created Is FrameworkElement Then CType(created, FrameworkElement).ParentObject = TryCast(parent, DependencyObject)
            Build(created, element, root)
            Return created
        End Function

        Private Sub Add(target As Object, member As PropertyInfo, child As Object, element As XElement)
            If member Is Nothing Then Throw New InvalidOperationException(target.GetType().Name & " holds no content")
            Dim current = member.GetValue(target)
            If TypeOf current Is IDictionary Then
                ' An implicit style is keyed by its TargetType string here, where Silverlight keys
                ' it by the Type.
                Dim key = If(element.Attribute(XName.Get("Key", XamlNamespace)), element.Attribute("TargetType")).Value
                CType(current, IDictionary).Add(key, child)
            ElseIf TypeOf current Is IList Then
                CType(current, IList).Add(child)
            Else
                member.SetValue(target, child)
            End If
        End Sub

        Private Sub SetMember(target As Object, name As String, value As String, root As Object)
            Dim handled = target.GetType().GetEvent(name)
            If handled IsNot Nothing Then
                Dim handler = root.GetType().GetMethod(value, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic)
                handled.AddEventHandler(target, [Delegate].CreateDelegate(handled.EventHandlerType, root, handler))
                Return
            End If
            Dim member = target.GetType().GetProperty(name)
            If member Is Nothing Then Return
            If value.StartsWith("{Binding") Then
                ' Keeps only the path; Mode, Converter and the other Binding settings are dropped,
                ' unlike Silverlight, which honours them.
                CType(target, DependencyObject).Bindings(name) = value.Substring(8).TrimEnd("}"c).Split(","c)(0).Replace("Path=", "").Trim()
            Else
                member.SetValue(target, ConvertValue(value, member.PropertyType, target))
            End If
        End Sub

        Private Function ConvertValue(value As String, type As Type, target As Object) As Object
            If value.StartsWith("{StaticResource") Then Return FindResource(target, value.Substring(15).TrimEnd("}"c).Replace("ResourceKey=", "").Trim())
            If type.IsEnum Then Return [Enum].Parse(type, value)
            If type Is GetType(Object) Then Return value
            Return Convert.ChangeType(value, type, Globalization.CultureInfo.InvariantCulture)
        End Function

        ''' <summary>The element's and its ancestors' resources, then the application's; a missing key fails the load.</summary>
        Private Function FindResource(target As Object, key As String) As Object
            Dim element = TryCast(target, FrameworkElement)
            Do While element IsNot Nothing
                If element.Resources.ContainsKey(key) Then Return element.Resources(key)
                element = TryCast(element.Parent, FrameworkElement)
            Loop
            If Application.Current IsNot Nothing AndAlso Application.Current.Resources.ContainsKey(key) Then Return Application.Current.Resources(key)
            ' Fails with InvalidOperationException here, where Silverlight raises a
            ' XamlParseException.
            Throw New InvalidOperationException("Cannot find a Resource with the Name/Key " & key)
        End Function

        Private Function FindType(ns As String, name As String) As Type
            Dim candidates As String() = Nothing
            If ns.StartsWith("clr-namespace:") Then
                ' The clr-namespace's assembly= part is dropped and every loaded assembly is
                ' searched, unlike Silverlight, which looks in the named assembly.
                candidates = {ns.Substring(14).Split(";"c)(0)}
            ElseIf Not ClrNamespaces.TryGetValue(ns, candidates) Then
                Return Nothing
            End If
            Return (From asm In AppDomain.CurrentDomain.GetAssemblies(), candidate In candidates
                    Let type = asm.GetType(candidate & "." & name) Where type IsNot Nothing Select type).FirstOrDefault()
        End Function
    End Module

End Namespace
