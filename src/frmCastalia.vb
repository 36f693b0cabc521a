Imports LSharp
Imports System.Data.OleDb
Imports AxShockwaveFlashObjects
Imports System.IO
Public Class frmCastalia
  ''' <summary>
  ''' Shared state between the handlers. getProblem sets Problem and Solution. getCode sets code and
  ''' BlockName, which the GetCode branch then reads back. InputExpression holds the last expression
  ''' received from the Flash movie.
  ''' </summary>
  Dim Problem, Solution, code, BlockName, InputExpression As String

  ''' <summary>
  ''' Starts the message loop on the form's default instance, so the program ends when that form
  ''' closes.
  ''' </summary>
  Public Shared Sub Main()
    Application.Run(frmCastalia)
  End Sub

  Public Sub New()
    MyBase.New()

    'This call is required by the Windows Form Designer.
    InitializeComponent()

    'Add any initialization after the InitializeComponent() call

  End Sub

  Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    WebBrowser1.Navigate("file:///" & Application.StartupPath.Replace("\", "/") & "/index.html")
    AxShockwaveFlash2.Movie = Application.StartupPath & "\Scroller2.swf"
    AxShockwaveFlash1.Movie = Application.StartupPath & "\Castalia2.swf"
  End Sub
#Region "Castalia"

  ''' <summary>
  ''' Reads every row of tblProblems and keeps only the one at zero-based position index. If index
  ''' is at or past the row count, Problem stays empty and Solution keeps its previous value.
  ''' </summary>
  Public Function getProblem(ByVal index As Integer) As String
    Dim conn As New OleDbConnection
    Dim cmd As New OleDbCommand
    Problem = ""
    conn = New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=castalia.mdb;")
    conn.Open()
    cmd = New OleDb.OleDbCommand("select * from tblProblems", conn)
    Dim cmdReader As OleDbDataReader = cmd.ExecuteReader()
    Dim row As Integer = 0
    While cmdReader.Read()

      If row = index Then
        Problem = cmdReader.Item(1)
        Solution = cmdReader.Item(2)
      End If
      row += 1
    End While
    cmdReader.Close()
    conn.Close()



    Return "<string>" & Problem & "</string>"
  End Function
  ''' <summary>
  ''' Joins every visible row as [problem]c0[/]c1[/]c2, using the first three columns. Records have
  ''' no separator other than the next [problem] marker. With no visible rows the result is just the
  ''' empty string tags.
  ''' </summary>
  Public Function ShowProblems() As String
    Dim conn As New OleDbConnection
    Dim cmd As New OleDbCommand
    Dim str = ""
    conn = New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=castalia.mdb;")
    conn.Open()
    cmd = New OleDb.OleDbCommand("select * from tblProblems where isvisible=1", conn)
    Dim cmdReader As OleDbDataReader = cmd.ExecuteReader()
    While cmdReader.Read()

      str = str & "[problem]" & cmdReader.Item(0) & "[/]" & cmdReader.Item(1) & "[/]" & cmdReader.Item(2)
    End While
    cmdReader.Close()
    conn.Close()



    Return "<string>" & str & "</string>"
  End Function
  ''' <summary>
  ''' Upserts a row of tblcode keyed on strTag. The stored code comes from strCode; the code
  ''' argument is only printed and quote-doubled locally. Null tag, block or code values are stored
  ''' as empty strings.
  ''' </summary>
  Public Function StoreCode(ByVal code As String, ByVal strTag As String, ByVal strBlock As String, ByVal strCode As String) As String
    Dim conn As New OleDbConnection
    Dim cmd As New OleDbCommand
    Dim cmdinsert As New OleDbCommand
    Dim cmdupdate As New OleDbCommand
    Problem = ""



    conn = New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=castalia.mdb;")
    conn.Open()
    Debug.Print(code)
    code = code.Replace("'", "''")
    cmd = New OleDb.OleDbCommand("Select * from tblcode  WHERE tag = ?", conn)
    cmd.Parameters.AddWithValue("@tag", If(strTag, ""))
    Dim cmdReader As OleDbDataReader = cmd.ExecuteReader()
    Dim cmdinsertreader As OleDbDataReader = Nothing
    Dim cmdupdatereader As OleDbDataReader = Nothing
    ' An existing row with this tag means update, otherwise insert, so this path writes at most
    ' one row per tag.
    If cmdReader.HasRows = False Then
      cmdinsert = New OleDb.OleDbCommand("insert into tblcode(BlockName,Code,Tag)  values(?,?,?)", conn)
      cmdinsert.Parameters.AddWithValue("@BlockName", If(strBlock, ""))
      cmdinsert.Parameters.AddWithValue("@Code", If(strCode, ""))
      cmdinsert.Parameters.AddWithValue("@Tag", If(strTag, ""))
      cmdinsertreader = cmdinsert.ExecuteReader()
    Else
      cmdupdate = New OleDb.OleDbCommand("UPDATE tblcode SET blockname=?, code = ? WHERE tag = ?", conn)
      cmdupdate.Parameters.AddWithValue("@BlockName", If(strBlock, ""))
      cmdupdate.Parameters.AddWithValue("@Code", If(strCode, ""))
      cmdupdate.Parameters.AddWithValue("@Tag", If(strTag, ""))
      cmdupdatereader = cmdupdate.ExecuteReader()
    End If

    cmdReader.Close()

    If cmdupdatereader IsNot Nothing Then cmdupdatereader.Close()

    If cmdinsertreader IsNot Nothing Then cmdinsertreader.Close()

    conn.Close()

  End Function
  ''' <summary>
  ''' Sets isvisible to 1 for the given id, so that problem starts appearing in ShowProblems.
  ''' Callers pass a string, which is converted to Integer at the call.
  ''' </summary>
  Public Function getPuzzleBox(ByVal PuzzleID As Integer) As String
    Dim conn As New OleDbConnection
    Dim cmd As New OleDbCommand
    Problem = ""
    conn = New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=castalia.mdb;")
    conn.Open()
    cmd = New OleDb.OleDbCommand("update tblProblems  set isvisible=1 WHERE id =" & PuzzleID, conn)
    Dim cmdReader As OleDbDataReader = cmd.ExecuteReader()
    cmdReader.Close()
    conn.Close()

  End Function

  ''' <summary>
  ''' If several rows share the tag, the last one read wins. If none match, code is empty and
  ''' BlockName keeps its earlier value.
  ''' </summary>
  Public Function getCode(ByVal tag As String) As String
    Dim conn As New OleDbConnection
    Dim cmd As New OleDbCommand
    conn = New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=castalia.mdb;")
    conn.Open()
    cmd = New OleDb.OleDbCommand("select BlockName,code from tblcode where tag=?", conn)
    cmd.Parameters.AddWithValue("@tag", If(tag, ""))
    Dim cmdReader As OleDbDataReader = cmd.ExecuteReader()
    code = ""
    While cmdReader.Read()

      BlockName = cmdReader.Item(0)
      code = cmdReader.Item(1)
    End While
    cmdReader.Close()
    conn.Close()
    Return "<string>" & code & "</string>"
  End Function


  ''' <summary>
  ''' Wraps both texts in one EQL form and evaluates it. For example, "(+ 1 2)" and "3" become "(EQL
  ''' (+ 1 2) 3)", and the printed result is returned.
  ''' </summary>
  Public Function CheckSolution(ByVal SExp As String, ByVal SExp2 As String) As String
    Dim expr As String
    Dim response As Object
    Dim x As String
    expr = "(EQL " & SExp & " " & SExp2 & ")"
    response = LSharp.Runtime.EvalString(expr)
    x = LSharp.Printer.WriteToString(response)

    Return "<string>" & x & "</string>"
  End Function
  Private Sub CheckProccess()

  End Sub
#End Region
  ''' <summary>
  ''' Parses the Flash request XML into a DataSet. Table "invoke" supplies the function name, and
  ''' each row of table 2 is read as one argument, first column. Every branch that answers wraps its
  ''' reply in string tags via SetReturnValue.
  ''' </summary>
  Private Sub AxShockwaveFlash1_FlashCall(ByVal sender As Object, ByVal e As AxShockwaveFlashObjects._IShockwaveFlashEvents_FlashCallEvent) Handles AxShockwaveFlash1.FlashCall
    Dim DataSettable As New DataSet()
    Dim result As Object
    Dim sr As New System.IO.StringReader(e.request)

    DataSettable.ReadXml(sr)

    Dim FunctionName As Object
    FunctionName = DataSettable.Tables("invoke").Rows(0)("name")
    Dim InputExp As String
    ' All arguments are joined without separators and evaluated as a single L Sharp expression.
    If FunctionName = "ProcessFlash" Then
      For Each dr As DataRow In DataSettable.Tables(2).Rows
        Debug.WriteLine(dr(0).ToString)
        InputExp = InputExp & dr(0).ToString
      Next
      InputExpression = InputExp
      result = LSharp.Runtime.EvalString(InputExp)
      AxShockwaveFlash1.SetReturnValue("<string>" & LSharp.Printer.WriteToString(result) & "</string>")
    ElseIf FunctionName = "QuestionFlash" Then
      ' Always asks for the problem at position 0.
      AxShockwaveFlash1.SetReturnValue(getProblem(0))
    ElseIf FunctionName = "ShowProblems" Then
      AxShockwaveFlash1.SetReturnValue(ShowProblems())
    ElseIf FunctionName = "CheckSolutionFlash" Then
      InputExp = ""
      ' Argument 0 is the player's expression and argument 1 the expected solution, so at least
      ' two arguments are required.
      InputExpression = DataSettable.Tables(2).Rows(0)(0).ToString
      Solution = DataSettable.Tables(2).Rows(1)(0).ToString
      AxShockwaveFlash1.SetReturnValue(CheckSolution(InputExpression, Solution))
    ElseIf FunctionName = "StoreCode" Then
      Dim strBlock As String
      Dim strCode As String
      Dim strTag As String
      ' Each argument is appended with a trailing quote-comma-quote. For example, B, C, T give
      ' 'B','C','T',' before trimming.
      InputExp = "'"

      For Each dr As DataRow In DataSettable.Tables(2).Rows
        InputExp = InputExp & dr(0).ToString & "','"
        ' Block, code and tag come from arguments 0, 1 and 2 on every pass, so any call with fewer
        ' than three arguments fails here.
        strBlock = DataSettable.Tables(2).Rows(0)(0).ToString
        strCode = DataSettable.Tables(2).Rows(1)(0).ToString
        strTag = DataSettable.Tables(2).Rows(2)(0).ToString
      Next
      ' Drops the last two characters, leaving 'B','C','T' in the example.
      InputExp = InputExp.Remove(InputExp.Length - 2, 2)

      StoreCode(InputExp, strTag, strBlock, strCode)

    ElseIf FunctionName = "GetCode" Then
      For Each dr As DataRow In DataSettable.Tables(2).Rows
        Debug.WriteLine(dr(0).ToString)
        InputExp = InputExp & dr(0).ToString
      Next

      ' The reply is built from the fields getCode fills, not from its return value, with "///"
      ' between block name and code.
      getCode(InputExp)
      AxShockwaveFlash1.SetReturnValue("<string>" & BlockName & "///" & code & "</string>")

    ElseIf FunctionName = "PuzzleBox" Then
      For Each dr As DataRow In DataSettable.Tables(2).Rows
        InputExp = InputExp & dr(0).ToString
      Next
      ' Reveals the puzzle, then returns the refreshed visible list.
      getPuzzleBox(InputExp)
      AxShockwaveFlash1.SetReturnValue(ShowProblems())

    End If

  End Sub

  ''' <summary>
  ''' The scroller movie answers only PuzzleBox, doing the same work as the main movie's branch. Any
  ''' other name gets no return value.
  ''' </summary>
  Private Sub AxShockwaveFlash2_FlashCall(ByVal sender As Object, ByVal e As AxShockwaveFlashObjects._IShockwaveFlashEvents_FlashCallEvent) Handles AxShockwaveFlash2.FlashCall
    Dim DataSettable As New DataSet()
    Dim sr As New System.IO.StringReader(e.request)

    DataSettable.ReadXml(sr)
    Dim InputExp As String
    Dim FunctionName As Object
    FunctionName = DataSettable.Tables("invoke").Rows(0)("name")

    If FunctionName = "PuzzleBox" Then
      InputExp = ""
      For Each dr As DataRow In DataSettable.Tables(2).Rows
        InputExp = InputExp & dr(0).ToString
      Next
      getPuzzleBox(InputExp)
      AxShockwaveFlash2.SetReturnValue(ShowProblems())
    End If
  End Sub

End Class
