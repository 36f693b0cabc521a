' Stand-in for the L Sharp runtime, which no registry serves: a small Lisp reader, evaluator and printer with just
' the two members that the form calls. Integers, decimals, strings, symbols (any case) and lists; T is true and NIL
' both the empty list and false; the special forms quote and if; + - * / = < > eql list cons car cdr.
Imports System.Globalization
Imports System.Text.RegularExpressions

Namespace Global.LSharp

  Friend Structure Symbol
    Public Name As String
  End Structure

  Friend Class Cons
    Public Car, Cdr As Object
  End Class

  Public Class Runtime

    Public Shared Function EvalString(ByVal text As String) As Object
      Dim tokens As New Queue(Of String)
      For Each token As Match In Regex.Matches(text, """[^""]*""|[()']|[^\s()'""]+")
        tokens.Enqueue(token.Value)
      Next
      Return Eval(Read(tokens))
    End Function

    Private Shared Function Read(ByVal tokens As Queue(Of String)) As Object
      If tokens.Count = 0 Then Throw New Exception("Unexpected end of input")
      Dim token = tokens.Dequeue()
      Dim number As Double
      Select Case token
        Case "("
          Dim items As New List(Of Object)
          Do Until tokens.Count > 0 AndAlso tokens.Peek() = ")"
            items.Add(Read(tokens))
          Loop
          tokens.Dequeue()
          Return MakeList(items)
        Case ")" : Throw New Exception("Unexpected )")
        Case "'" : Return MakeList({New Symbol With {.Name = "QUOTE"}, Read(tokens)})
      End Select
      If token.StartsWith("""") Then Return token.Substring(1, token.Length - 2)
      If Regex.IsMatch(token, "^[+-]?\d+$") Then Return Integer.Parse(token, CultureInfo.InvariantCulture)
      If Double.TryParse(token, NumberStyles.Float, CultureInfo.InvariantCulture, number) Then Return number
      Select Case token.ToUpperInvariant()
        Case "T" : Return True
        Case "NIL" : Return Nothing
      End Select
      Return New Symbol With {.Name = token.ToUpperInvariant()}
    End Function

    Private Shared Function MakeList(ByVal items As IList(Of Object)) As Object
      Dim list As Object = Nothing
      For i = items.Count - 1 To 0 Step -1
        list = New Cons With {.Car = items(i), .Cdr = list}
      Next
      Return list
    End Function

    Private Shared Function Eval(ByVal form As Object) As Object
      ' Evaluating any symbol outside quote throws here, because this stub keeps no environment at
      ' all, whereas the L Sharp runtime binds variables and functions to symbols.
      If TypeOf form Is Symbol Then Throw New Exception("Unbound symbol: " & CType(form, Symbol).Name)
      If Not TypeOf form Is Cons Then Return form
      Dim expression As Cons = form
      Dim name = If(TypeOf expression.Car Is Symbol, CType(expression.Car, Symbol).Name, Printer.WriteToString(expression.Car))
      Dim args As New List(Of Object)
      Dim rest As Cons = expression.Cdr
      While rest IsNot Nothing
        args.Add(rest.Car)
        rest = rest.Cdr
      End While
      Select Case name
        Case "QUOTE" : Return args(0)
        Case "IF"
          Dim test = Eval(args(0))
          If test IsNot Nothing AndAlso Not False.Equals(test) Then Return Eval(args(1))
          Return If(args.Count > 2, Eval(args(2)), Nothing)
      End Select
      args = args.Select(AddressOf Eval).ToList()
      Select Case name
        Case "+", "-", "*", "/"
          If args.Count < 2 Then args.Insert(0, If("+-".Contains(name), 0, 1))
          Dim result = args(0)
          For Each arg In args.Skip(1)
            result = Arithmetic(name, result, arg)
          Next
          Return result
        Case "=", "<", ">"
          For i = 1 To args.Count - 1
            If Not If(name = "=", args(i - 1) = args(i), If(name = "<", args(i - 1) < args(i), args(i - 1) > args(i))) Then Return False
          Next
          Return True
        Case "EQL"
          Return args(0) Is args(1) OrElse args(0) IsNot Nothing AndAlso args(1) IsNot Nothing AndAlso
            args(0).GetType() Is args(1).GetType() AndAlso args(0).Equals(args(1))
        Case "LIST" : Return MakeList(args)
        Case "CONS" : Return New Cons With {.Car = args(0), .Cdr = args(1)}
        Case "CAR" : Return If(args(0) Is Nothing, Nothing, CType(args(0), Cons).Car)
        Case "CDR" : Return If(args(0) Is Nothing, Nothing, CType(args(0), Cons).Cdr)
      End Select
      Throw New Exception("Undefined function: " & name)
    End Function

    Private Shared Function Arithmetic(ByVal name As String, ByVal a As Object, ByVal b As Object) As Object
      Select Case name
        Case "+" : Return a + b
        Case "-" : Return a - b
        Case "*" : Return a * b
      End Select
      If TypeOf a Is Integer AndAlso TypeOf b Is Integer Then Return a \ b
      Return a / b
    End Function
  End Class

  Public Class Printer

    Public Shared Function WriteToString(ByVal value As Object) As String
      If value Is Nothing OrElse False.Equals(value) Then Return "NIL"
      If True.Equals(value) Then Return "T"
      If TypeOf value Is String Then Return """" & value & """"
      If TypeOf value Is Symbol Then Return CType(value, Symbol).Name
      If Not TypeOf value Is Cons Then Return Convert.ToString(value, CultureInfo.InvariantCulture)
      Dim items As New List(Of String)
      While TypeOf value Is Cons
        items.Add(WriteToString(CType(value, Cons).Car))
        value = CType(value, Cons).Cdr
      End While
      Return "(" & String.Join(" ", items) & If(value Is Nothing, "", " . " & WriteToString(value)) & ")"
    End Function
  End Class

End Namespace
