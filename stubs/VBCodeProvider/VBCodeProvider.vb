' Stand-in VB compiler for the site's markup (.aspx, .Master) under Mono, which has no VB
' compiler of its own ("Error running vbnc"). Mono's VB code generator still writes the code;
' this provider compiles the written files with Roslyn (Microsoft.CodeAnalysis.VisualBasic).
' Registered in web.config under system.web/compilation/compilers.
Imports System.CodeDom.Compiler
Imports Microsoft.CodeAnalysis
Imports Microsoft.CodeAnalysis.VisualBasic

Public Class RoslynVBCodeProvider
    Inherits Microsoft.VisualBasic.VBCodeProvider

    Public Overrides Function CompileAssemblyFromFile(options As CompilerParameters, ParamArray fileNames As String()) As CompilerResults
        Dim results As New CompilerResults(options.TempFiles)
        If String.IsNullOrEmpty(options.OutputAssembly) Then options.OutputAssembly = options.TempFiles.AddExtension("dll")
        Dim trees = fileNames.Select(Function(f) VisualBasicSyntaxTree.ParseText(File.ReadAllText(f), path:=f))
        ' Bare names ("System.dll") are looked up in the runtime's folder and its Facades.
        Dim runtimeDir = Path.GetDirectoryName(GetType(Object).Assembly.Location)
        Dim names = options.ReferencedAssemblies.Cast(Of String)().Concat({"mscorlib.dll", "System.dll", "Microsoft.VisualBasic.dll", "Facades/netstandard.dll"})
        Dim refs = names.Select(Function(r) If(File.Exists(r), r, Path.Combine(runtimeDir, r))).
            Where(Function(r) File.Exists(r)).Select(Function(r) Path.GetFullPath(r)).
            Distinct(StringComparer.OrdinalIgnoreCase).Select(Function(r) MetadataReference.CreateFromFile(r))
        Dim kind = If(options.GenerateExecutable, OutputKind.ConsoleApplication, OutputKind.DynamicallyLinkedLibrary)
        Dim compilation = VisualBasicCompilation.Create(Path.GetFileNameWithoutExtension(options.OutputAssembly), trees, refs,
                                                        New VisualBasicCompilationOptions(kind))
        Dim emitted = compilation.Emit(options.OutputAssembly)
        For Each d In emitted.Diagnostics.Where(Function(x) x.Severity = DiagnosticSeverity.Error)
            Dim span = d.Location.GetLineSpan()
            results.Errors.Add(New CompilerError(span.Path, span.StartLinePosition.Line + 1, span.StartLinePosition.Character + 1, d.Id, d.GetMessage()))
        Next
        results.NativeCompilerReturnValue = If(emitted.Success, 0, 1)
        If emitted.Success Then results.PathToAssembly = options.OutputAssembly
        Return results
    End Function
End Class
