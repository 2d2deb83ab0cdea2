' Install-time tool, not part of the site: Debian ships no Visual Basic runtime for Mono. This rewrites the .NET SDK's own
' Microsoft.VisualBasic.Core.dll into a Microsoft.VisualBasic 10.0.0.0 that Mono loads: each type it takes from .NET's
' assemblies is taken from Mono's mscorlib, System, System.Core, System.Xml or System.Runtime.Serialization, else netstandard.
' Usage: VisualBasicRuntime <Microsoft.VisualBasic.Core.dll> <Microsoft.VisualBasic.dll to write>
Module Program
    Sub Main(args As String())
        Dim vb = ModuleDefinition.ReadModule(args(0))
        Dim monoTypes As New Dictionary(Of String, AssemblyNameReference)
        For Each name In {"mscorlib", "System", "System.Core", "System.Xml", "System.Runtime.Serialization"}
            Dim mono = ModuleDefinition.ReadModule("/usr/lib/mono/4.5/" & name & ".dll")
            Dim assembly = AssemblyNameReference.Parse(mono.Assembly.FullName)
            For Each t In mono.Types
                If t.IsPublic AndAlso Not monoTypes.ContainsKey(t.FullName) Then monoTypes(t.FullName) = assembly
            Next
        Next
        Dim netstandard As New AssemblyNameReference("netstandard", New Version(2, 0, 0, 0)) With {.PublicKeyToken = {&HCC, &H7B, &H13, &HFF, &HCD, &H2D, &HDD, &H51}}
        Dim dotnet = vb.AssemblyReferences.Where(Function(r) Not r.Name.StartsWith("Microsoft.VisualBasic")).ToList()
        Dim used As New Dictionary(Of String, AssemblyNameReference)
        For Each t In vb.GetTypeReferences()
            If t.DeclaringType IsNot Nothing OrElse Not dotnet.Contains(TryCast(t.Scope, AssemblyNameReference)) Then Continue For
            Dim assembly As AssemblyNameReference = Nothing
            If Not monoTypes.TryGetValue(t.FullName, assembly) Then assembly = netstandard
            If Not used.ContainsKey(assembly.Name) Then
                used(assembly.Name) = assembly
                vb.AssemblyReferences.Add(assembly)
            End If
            t.Scope = used(assembly.Name)
        Next
        For Each t In vb.GetTypeReferences()
            Dim outer = t.DeclaringType
            If outer Is Nothing Then Continue For
            While outer.DeclaringType IsNot Nothing
                outer = outer.DeclaringType
            End While
            t.Scope = outer.Scope
        Next
        For Each r In dotnet
            vb.AssemblyReferences.Remove(r)
        Next
        vb.Attributes = vb.Attributes Or ModuleAttributes.ILOnly
        vb.Assembly.Name.Name = "Microsoft.VisualBasic"
        vb.Assembly.Name.Version = New Version(10, 0, 0, 0)
        vb.Name = "Microsoft.VisualBasic.dll"
        vb.Write(args(1))
    End Sub
End Module
