' The web front end's part, and no more: creates a component by its ProgId, sets its settings,
' walks its accessors and calls one method late-bound, then prints the result and every argument
' (a REQUESTDATA as its Key=Value pairs, in the form below).
' Usage: Host ProgId [[Accessor.]Name=Value ...] [Accessor. ...]Method [argument ...]
' An argument written ProgId{Key=Value;Key=Value} is a created object filled with Add(Key, Value),
' as the host hands a PAYMENT.REQUESTDATA to the jobs that take one; \; in a value stands for ;.
Imports Microsoft.VisualBasic.CompilerServices
Imports System.Text.RegularExpressions

Module Host

    Function Main(ByVal args As String()) As Integer
        If args.Length < 2 Then
            Console.Error.WriteLine("usage: Host ProgId [Name=Value ...] [Accessor.]Method [argument ...]")
            Return 2
        End If
        Dim target As Object = CreateObject(args(0))
        Dim i As Integer = 1
        Do While i < args.Length AndAlso args(i).Contains("=")
            Dim setting As String() = args(i).Split(New Char() {"="c}, 2)
            Dim names As String() = setting(0).Split("."c)
            Dim owner As Object = target
            For Each accessor As String In names.Take(names.Length - 1)
                owner = NewLateBinding.LateGet(owner, Nothing, accessor, New Object() {}, Nothing, Nothing, Nothing)
            Next
            NewLateBinding.LateSet(owner, Nothing, names(names.Length - 1), New Object() {setting(1)}, Nothing, Nothing)
            i += 1
        Loop
        Dim path As String() = args(i).Split("."c)
        For Each accessor As String In path.Take(path.Length - 1)
            target = NewLateBinding.LateGet(target, Nothing, accessor, New Object() {}, Nothing, Nothing, Nothing)
        Next
        Dim callArgs As Object() = args.Skip(i + 1).Select(AddressOf Argument).ToArray()
        Dim copyBack(callArgs.Length - 1) As Boolean
        For k As Integer = 0 To copyBack.Length - 1
            copyBack(k) = True
        Next
        Dim result As Object = NewLateBinding.LateGet(target, Nothing, path(path.Length - 1), callArgs, Nothing, Nothing, copyBack)
        Console.WriteLine("return: " & Convert.ToString(result))
        For k As Integer = 0 To callArgs.Length - 1
            Dim shown As String = Convert.ToString(callArgs(k))
            If TypeName(callArgs(k)) = "REQUESTDATA" Then
                Dim pairs As New List(Of String)
                For Each key As Object In callArgs(k).Keys
                    pairs.Add(key & "=" & Convert.ToString(callArgs(k).Item(key)).Replace(";", "\;"))
                Next
                shown = String.Join(";", pairs)
            End If
            Console.WriteLine("arg" & (k + 1) & ": " & shown)
        Next
        Return 0
    End Function

    Private Function Argument(ByVal text As String) As Object
        Dim bag As Match = Regex.Match(text, "^([\w.]+)\{(.*)\}$", RegexOptions.Singleline)
        If Not bag.Success Then Return text
        Dim data As Object = CreateObject(bag.Groups(1).Value)
        For Each pair As String In Regex.Split(bag.Groups(2).Value, "(?<!\\);").Where(Function(p) p.Length > 0)
            Dim keyValue As String() = pair.Replace("\;", ";").Split(New Char() {"="c}, 2)
            data.Add(keyValue(0), If(keyValue.Length > 1, keyValue(1), ""))
        Next
        Return data
    End Function

End Module
