Imports System.IO
Imports Microsoft.Data.Sqlite
Imports Xunit

' Each job of the form as a movie's call reaches it: a request typed into a Flash stand-in's box and sent with its
' button, on a copy of castalia.mdb in a folder of the test's own.
Public Class JobTests
  Implements IDisposable

  ''' <summary>
  ''' A field initializer runs before the constructor body, so the form is built while the old
  ''' working directory still holds; only Show comes after the copy.
  ''' </summary>
  Private ReadOnly Form As New frmCastalia

  Public Sub New()
    ' A fresh random folder as the working directory makes the relative castalia.mdb resolve to
    ' this test's own copy, so stored code from one test never reaches another.
    Environment.CurrentDirectory = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
    File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "castalia.mdb"), "castalia.mdb")
    Form.Show()
  End Sub

  Public Sub Dispose() Implements IDisposable.Dispose
    Form.Close()
  End Sub

  Private Function Send(ByVal flashName As String, ByVal functionName As String, ByVal ParamArray arguments As String()) As String
    Dim flash = Form.Controls.Find(flashName, True)(0)
    ' The movie's parent is its tab page and that page's parent the TabControl; selecting the page
    ' shows the button, and PerformClick does nothing on a button that cannot be selected.
    CType(flash.Parent.Parent, TabControl).SelectedTab = flash.Parent
    flash.Controls("Request").Text = "<invoke name=""" & functionName & """ returntype=""xml""><arguments>" &
      String.Concat(arguments.Select(Function(argument) "<string>" & argument & "</string>")) & "</arguments></invoke>"
    CType(flash.Controls("Send"), Button).PerformClick()
    Return flash.Controls("Returned").Text
  End Function

  <Fact>
  Public Sub MainOpensTheWindowWithItsTabsAndMovies()
    Dim seen = ""
    ' The tick fires on the message loop that Main runs, so it can inspect and then close the
    ' window Main opened.
    Dim timer As New Timer With {.Interval = 300}
    AddHandler timer.Tick,
      Sub()
        timer.Stop()
        ' The test's own form is open as well, so the window is picked as the other frmCastalia.
        Dim window = Application.OpenForms.OfType(Of frmCastalia).First(Function(f) f IsNot Form)
        Dim movie = Function(name As String) CType(window.Controls.Find(name, True)(0), AxShockwaveFlashObjects.AxShockwaveFlash).Movie
        Dim tabs = window.Controls.Find("TabControl1", False)(0).Controls.Cast(Of Control).Select(Function(tab) tab.Text)
        seen = window.Text & ": " & String.Join(", ", tabs) & ": " & movie("AxShockwaveFlash1") & ", " & movie("AxShockwaveFlash2")
        window.Close()
      End Sub
    timer.Start()
    ' The assert below only holds if Main returns after the tick has filled seen.
    frmCastalia.Main()
    Assert.Equal("Castalia: WorkBench, Catacomb, Journal: " & Application.StartupPath & "\Castalia2.swf, " & Application.StartupPath & "\Scroller2.swf", seen)
  End Sub

  <Fact>
  Public Sub JournalPageShipsBesideTheProgram()
    Assert.True(File.Exists(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "index.html")))
  End Sub

  <Fact>
  Public Sub ProcessFlashEvaluatesTheJoinedArguments()
    ' The two arguments join to (+ 1 2 3), which evaluates to 6.
    Assert.Equal("<string>6</string>", Send("AxShockwaveFlash1", "ProcessFlash", "(+ 1 2", " 3)"))
  End Sub

  <Fact>
  Public Sub QuestionFlashReturnsAProblem()
    Assert.Equal("<string>Add 2 and 3.</string>", Send("AxShockwaveFlash1", "QuestionFlash"))
  End Sub

  <Fact>
  Public Sub CheckSolutionFlashComparesTheAnswerWithTheSolution()
    ' T and NIL are the printer's forms of true and false.
    Assert.Equal("<string>T</string>", Send("AxShockwaveFlash1", "CheckSolutionFlash", "(+ 2 3)", "5"))
    Assert.Equal("<string>NIL</string>", Send("AxShockwaveFlash1", "CheckSolutionFlash", "4", "5"))
  End Sub

  <Fact>
  Public Sub StoreCodeInsertsANewTagAndUpdatesAKnownOne()
    Send("AxShockwaveFlash1", "StoreCode", "Adder", "(+ 1 2)", "sum")
    Send("AxShockwaveFlash1", "StoreCode", "Doubler", "(* 2 2)", "sum")
    Using db As New SqliteConnection("Data Source=" & Path.GetFullPath("castalia.mdb"))
      db.Open()
      ' Both calls use the tag sum, so one row holding Doubler shows that the second call updated
      ' the first row rather than adding another.
      Assert.Equal("Doubler///(* 2 2)", New SqliteCommand("select group_concat(BlockName || '///' || Code) from tblcode where Tag = 'sum'", db).ExecuteScalar())
    End Using
  End Sub

  <Fact>
  Public Sub GetCodeLoadsTheBlockStoredUnderTheJoinedTag()
    Send("AxShockwaveFlash1", "StoreCode", "Adder", "(+ 1 2)", "sum")
    ' The arguments su and m join to the tag sum.
    Assert.Equal("<string>Adder///(+ 1 2)</string>", Send("AxShockwaveFlash1", "GetCode", "su", "m"))
  End Sub

  <Theory>
  <InlineData("AxShockwaveFlash1")>
  <InlineData("AxShockwaveFlash2")>
  Public Sub APuzzleBoxUnlocksALockedProblemAndReturnsTheList(ByVal flashName As String)
    ' Problem 3 is absent before PuzzleBox unlocks it.
    Dim unlocked = "[problem]1[/]Add 2 and 3.[/]5[problem]2[/]Take the first element of the list (a b c).[/]'a"
    Assert.Equal("<string>" & unlocked & "</string>", Send("AxShockwaveFlash1", "ShowProblems"))
    Dim listed = "<string>" & unlocked & "[problem]3[/]Multiply 6 by 7.[/]42</string>"
    ' The empty second argument is sent as an empty <string></string>.
    Assert.Equal(listed, Send(flashName, "PuzzleBox", "3", ""))
    ' Listing again shows that the unlock was kept in the database.
    Assert.Equal(listed, Send("AxShockwaveFlash1", "ShowProblems"))
  End Sub
End Class
