' Loads the plug-in and runs its command through its own classes, as the Rhino stand-in does.
Public Class PlugInTests

  ' The block a macro statement opens or closes, if any: Sub, block If (nothing after Then), For.
  Private Shared ReadOnly Opens As New Regex("^(?<b>Sub) |^(?<b>If)\b.*\bThen$|^(?<b>For)\b", RegexOptions.IgnoreCase)
  Private Shared ReadOnly Closes As New Regex("^End (?<b>Sub|If)\b|^(?<b>Next)\b", RegexOptions.IgnoreCase)

  ' Runs the command and returns what reaches RunScript, which the stand-in prints.
  Private Shared Function RunCommand() As String
    ' Output is restored in Finally so a failing assertion still leaves later tests writing to the
    ' real console.
    Dim saved As TextWriter = Console.Out
    Dim output As New StringWriter()
    Console.SetOut(output)
    Try
      Assert.Equal(IRhinoCommand.result.success, New TheOrcaOffsetTableCommand().RunCommand(Nothing))
    Finally
      Console.SetOut(saved)
    End Try
    Return output.ToString()
  End Function

  ' A macro line without its comment, trimmed; an apostrophe inside a string is no comment.
  Private Shared Function Statement(ByVal line As String) As String
    Dim inString As Boolean = False
    For i As Integer = 0 To line.Length - 1
      ' Each quote flips inString, and a doubled quote flips it twice and leaves it unchanged; in
      ' Print "it's" 'note the apostrophe at index 9 lies inside quotes and is kept, the one at 13
      ' cuts the line, giving Print "it's".
      If line(i) = """"c Then inString = Not inString
      If line(i) = "'"c AndAlso Not inString Then Return line.Substring(0, i).Trim()
    Next
    Return line.Trim()
  End Function

  <Fact>
  Public Sub LoadingSucceedsWithTheGuidThatTheLoaderModuleEmbeds()
    Dim plugIn As New MonkeyScriptWrapperPlugin()
    Assert.Equal(1, plugIn.OnLoadPlugIn())
    Dim embedded As String = GetType(LibraryLoader_498171c5_b8eb_4b39_605d_219e33e20dec).Name
    ' The ID must equal the GUID spelled in the loader type's name: the text after LibraryLoader_,
    ' with each underscore turned back into a hyphen.
    Assert.Equal(New Guid(embedded.Substring("LibraryLoader_".Length).Replace("_", "-")), plugIn.PlugInID())
  End Sub

  <Fact>
  Public Sub CommandHandsTheWholeOffsetTableMacroToRunScript()
    Dim macro As String = RunCommand()
    Assert.StartsWith("! -_RunScript (" & vbCrLf, macro)
    Assert.EndsWith(vbCrLf & "End Sub" & vbCrLf & ")" & Environment.NewLine, macro)
    Assert.Contains(vbCrLf & "Sub OffsetTable(successful)" & vbCrLf, macro)
  End Sub

  <Fact>
  Public Sub MacroBlocksPairUp()
    Dim open As New Stack(Of String)()
    Dim lines As String() = RunCommand().Split({vbCrLf}, StringSplitOptions.None)
    For number As Integer = 1 To lines.Length
      Dim code As String = Statement(lines(number - 1))
      Dim opened As Match = Opens.Match(code)
      If opened.Success Then open.Push(opened.Groups("b").Value.ToLowerInvariant())
      Dim closed As Match = Closes.Match(code)
      If closed.Success Then
        ' Next closes a For, so it is renamed for before matching the popped opener; an empty
        ' stack or a different opener fails the test.
        Dim block As String = closed.Groups("b").Value.ToLowerInvariant().Replace("next", "for")
        Assert.True(open.Count > 0 AndAlso open.Pop() = block, "line " & number & " closes no open " & block & ": " & code)
      End If
    Next
    Assert.Empty(open)
  End Sub

  <Fact>
  Public Sub RowCountsSpanEveryColumnOfTheirTable()
    Dim lines As String() = RunCommand().Split({vbCrLf}, StringSplitOptions.None).Select(Function(l) l.Trim()).ToArray()
    ' Range stops one short of the last index so lines(i + 1) stays in bounds; each
    ' NumberOfPrintRows line yields the loop header that follows it.
    Dim loops = Enumerable.Range(0, lines.Length - 1).Where(Function(i) lines(i).StartsWith("NumberOfPrintRows = ")) _
                          .Select(Function(i) lines(i + 1))
    Dim buttocks As String = "For j=0 To NumberOfButtocks + NumberOf3DCurves - 1"
    Dim waterlines As String = "For j=0 To NumberOfWaterlines + NumberOf3DCurves - 1"
    Assert.Equal({buttocks, buttocks, waterlines, waterlines}, loops)
  End Sub

End Class
