' A stand-in for the Windows Script Control (MSScriptControl.ScriptControl), a COM component that
' this machine can't have. It holds only the members CodeBot calls, and runs the VBScript it is
' given by turning it into a Visual Basic .NET class that Roslyn compiles in memory: global code
' becomes the constructor, global variables become fields, and every Sub or Function a method.
Imports System.Reflection
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Threading
Imports Microsoft.CodeAnalysis
Imports Microsoft.CodeAnalysis.VisualBasic
Imports Microsoft.CodeAnalysis.VisualBasic.Syntax

Public Class ScriptControl
    Public Property Language As String
    Public Property UseSafeSubset As Boolean

    ''' <summary>
    ''' Milliseconds that AddCode's global code or one Run may take before it is aborted.
    ''' </summary>
    Public Property Timeout As Integer = 10000

    Public ReadOnly Property [Error] As New Global.MSScriptControl.Error

    ' The running script: an instance of the compiled class, holding the global state.
    Private script As Object

    Private Shared ReadOnly references As MetadataReference() = {
        MetadataReference.CreateFromFile(GetType(Object).Assembly.Location),
        MetadataReference.CreateFromFile(GetType(Uri).Assembly.Location),
        MetadataReference.CreateFromFile(GetType(Strings).Assembly.Location)}

    ''' <summary>
    ''' Drops all code and all global state.
    ''' </summary>
    Public Sub Reset()
        script = Nothing
        [Error].Description = ""
    End Sub

    ''' <summary>
    ''' Compiles the code and runs its global statements.
    ''' </summary>
    Public Sub AddCode(code As String)
        Dim scriptClass As Type = Compile(Translate(code))
        RunGuarded(Sub() script = Activator.CreateInstance(scriptClass))
    End Sub

    ''' <summary>
    ''' Calls a Sub or Function of the script, whatever the case of its name, and returns its value.
    ''' </summary>
    Public Function Run(procedureName As String, ParamArray arguments() As Object) As Object
        Dim procedure As MethodInfo = script.GetType().GetMethod(procedureName, BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
        Dim result As Object = Nothing
        RunGuarded(Sub() result = procedure.Invoke(script, arguments))
        Return result
    End Function

    ''' <summary>
    ''' Splits VBScript into global declarations, global statements and procedures, and writes them
    ''' as one class. Variables assigned or dimensioned outside every procedure become fields; the
    ''' rest stay implicit locals, as Option Explicit Off makes them.
    ''' </summary>
    Private Function Translate(code As String) As String
        Dim declared As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        Dim assigned As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        Dim fields As New StringBuilder
        Dim globalCode As New StringBuilder
        Dim procedures As New StringBuilder
        Dim inProcedure As Boolean = False

        For Each line As String In code.Split({vbCrLf, vbLf}, StringSplitOptions.None)
            ' VBScript's While ... Wend is VB.NET's While ... End While.
            line = Regex.Replace(line, "^(\s*)Wend\b", "$1End While", RegexOptions.IgnoreCase)
            If Regex.IsMatch(line, "^\s*((Public|Private)\s+)?(Sub|Function)\s", RegexOptions.IgnoreCase) Then
                inProcedure = True
            End If

            If inProcedure Then
                procedures.AppendLine(line)
                inProcedure = Not Regex.IsMatch(line, "^\s*End\s+(Sub|Function)\b", RegexOptions.IgnoreCase)
            ElseIf Regex.IsMatch(line, "^\s*Dim\s", RegexOptions.IgnoreCase) Then
                Dim names As String = Regex.Replace(line, "^\s*Dim\s", "", RegexOptions.IgnoreCase)
                fields.AppendLine("Public " & names)
                For Each name As Match In Regex.Matches(names, "(?:^|,)\s*(\w+)")
                    declared.Add(name.Groups(1).Value)
                Next
            Else
                Dim assignment As Match = Regex.Match(line, "^\s*(?:For\s+)?(\w+)\s*=", RegexOptions.IgnoreCase)
                If assignment.Success Then
                    assigned.Add(assignment.Groups(1).Value)
                End If
                globalCode.AppendLine(line)
            End If
        Next

        assigned.ExceptWith(declared)
        For Each name As String In assigned
            fields.AppendLine("Public " & name)
        Next

        Return "Public Class Script" & vbCrLf &
            fields.ToString() &
            "Public Sub New()" & vbCrLf & globalCode.ToString() & "End Sub" & vbCrLf &
            procedures.ToString() &
            "Private Function ScriptDivisor(divisor)" & vbCrLf &
            "If divisor = 0 Then Throw New DivideByZeroException()" & vbCrLf &
            "Return divisor" & vbCrLf &
            "End Function" & vbCrLf &
            "End Class"
    End Function

    ''' <summary>
    ''' Compiles the translated script, after making /, \ and Mod check their divisor, since VB.NET's
    ''' / by zero gives Infinity where VBScript raises "Division by zero".
    ''' </summary>
    Private Function Compile(source As String) As Type
        Dim tree As SyntaxTree = VisualBasicSyntaxTree.ParseText(source)
        tree = tree.WithRootAndOptions(New DivisorRewriter().Visit(tree.GetRoot()), tree.Options)
        Dim options As New VisualBasicCompilationOptions(OutputKind.DynamicallyLinkedLibrary,
            globalImports:=GlobalImport.Parse("Microsoft.VisualBasic", "System"),
            optionStrict:=OptionStrict.Off, optionInfer:=False, optionExplicit:=False)
        Dim compilation As VisualBasicCompilation = VisualBasicCompilation.Create("Script" & Guid.NewGuid().ToString("N"), {tree}, references, options)

        Using image As New IO.MemoryStream()
            Dim firstError As Diagnostic = compilation.Emit(image).Diagnostics.FirstOrDefault(Function(d) d.Severity = DiagnosticSeverity.Error)
            If firstError Is Nothing Then
                Return Assembly.Load(image.ToArray()).GetType("Script")
            End If
            ' BC30057 and BC30455: too many arguments, or one left out.
            Fail(If(firstError.Id = "BC30057" Or firstError.Id = "BC30455", "Wrong number of arguments or invalid property assignment", firstError.GetMessage()))
            Return Nothing
        End Using
    End Function

    Private Class DivisorRewriter
        Inherits VisualBasicSyntaxRewriter

        Public Overrides Function VisitBinaryExpression(node As BinaryExpressionSyntax) As SyntaxNode
            node = DirectCast(MyBase.VisitBinaryExpression(node), BinaryExpressionSyntax)
            If node.IsKind(SyntaxKind.DivideExpression) Or node.IsKind(SyntaxKind.IntegerDivideExpression) Or node.IsKind(SyntaxKind.ModuloExpression) Then
                Return node.WithRight(SyntaxFactory.ParseExpression("ScriptDivisor(" & node.Right.ToString() & ")").WithTriviaFrom(node.Right))
            End If
            Return node
        End Function
    End Class

    ''' <summary>
    ''' Runs script code on its own thread, aborting it after Timeout milliseconds, and turns what it
    ''' throws into the error VBScript would give.
    ''' </summary>
    Private Sub RunGuarded(work As Action)
        Dim failure As Exception = Nothing
        Dim worker As New Thread(Sub()
                                     Try
                                         work()
                                     Catch ex As Exception
                                         failure = If(TypeOf ex Is TargetInvocationException, ex.InnerException, ex)
                                     End Try
                                 End Sub)
        worker.Start()
        If Not worker.Join(Timeout) Then
            worker.Abort()
            Fail("The script was aborted because execution exceeded the specified timeout period.")
        ElseIf TypeOf failure Is DivideByZeroException Then
            Fail("Division by zero")
        ElseIf failure IsNot Nothing Then
            Fail(failure.Message)
        End If
    End Sub

    Private Sub Fail(description As String)
        [Error].Description = description
        Throw New Exception(description)
    End Sub
End Class

''' <summary>
''' The last error that AddCode or Run raised.
''' </summary>
Public Class [Error]
    Public Property Description As String = ""
End Class
