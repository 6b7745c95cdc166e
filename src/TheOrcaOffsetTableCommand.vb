' Adds a Rhino command that builds a hull offset table in Excel by assembling a VBScript program
' as text and handing it to Rhino's RunScript command. The script reads axis directions from a
' plug-in when one is loaded, and otherwise uses fixed ones. It then gathers curves through a
' popup choice, sorts planar curves into stations, buttocks and waterlines by the axis plane they
' lie in, and orders each set by its constant coordinate. Every station is intersected with the
' other curves, and the results fill two print arrays, each written to its own worksheet. A ByRef
' flag carries the outcome back to the script's top level.
Imports RMA.Rhino

''' <summary>
''' Keeps no fields; each run builds its script text from scratch, so runs share no state.
''' </summary>
Public Class TheOrcaOffsetTableCommand
  Inherits MRhinoScriptCommand

  ''' <summary>
  ''' Returns one fixed identifier on every call; nothing else in the class reads it.
  ''' </summary>
  Public Overrides Function CommandUUID() As System.Guid
    Return New System.Guid("{dce7789b-0100-460c-8b4e-b85cb7a2adda}")
  End Function

  ''' <summary>
  ''' The command name as it appears on the Rhino command line.
  ''' </summary>
  Public Overrides Function EnglishCommandName() As String
    Return "OrcaOffsetTable"
  End Function

  ''' <summary>
  ''' Builds the whole offset-table program as one VBScript string, appending each source line with
  ''' vbCrLf so the script keeps its line structure, then runs it through RunScript. Everything the
  ''' user sees, including errors and the Excel output, happens inside that script. Its outcome is
  ''' reported only by message boxes, because the method returns success on every run whatever the
  ''' script did.
  ''' </summary>
  Public Overrides Function RunCommand(ByVal context As IRhinoCommandContext) As IRhinoCommand.result
    ' Runs before the script text is built, so it happens on every command run, including runs the
    ' user later cancels from the popup or the confirmation box.
    LibraryLoader_498171c5_b8eb_4b39_605d_219e33e20dec.LoadLibraries()

    ' The text opens with the RunScript command and an opening parenthesis that the final ")"
    ' appended at the end closes. Everything between is one VBScript program, and VBScript checks
    ' the syntax of the whole program before running any of it, so one malformed appended line
    ' affects every stage.
    Dim script As String = "! -_RunScript (" & vbCrLf
    ' Option Explicit is itself commented out inside the script, which is what lets later lines
    ' use undeclared names such as NumberOfOrcaCurves, TotalPrintRows, PrintRow, ColumnLetter and
    ' WaterlinePrint.
    script &= "'Option Explicit" & vbCrLf
    ' Declared at script top level so OffsetTable can write its result back into it through the
    ' ByRef argument.
    script &= "Dim successful" & vbCrLf
    ' Top-level errors are skipped with Resume Next, so a failure inside OffsetTable does not stop
    ' the script; the successful flag checked just below is the only report of how the Sub ended.
    script &= "On Error Resume Next" & vbCrLf
    ' VBScript passes arguments ByRef by default, so assignments to successful inside OffsetTable
    ' change this top-level variable. The call can precede the Sub definition because VBScript
    ' defines procedures before it runs top-level code.
    script &= "Call OffsetTable(successful)" & vbCrLf
    ' VBScript names are case-insensitive, so Successful and successful are the same variable.
    ' This box appears only when the Sub returns with the flag still False, as after the
    ' no-sections exit or the Err exit near the end.
    script &= "If Not Successful Then" & vbCrLf
    script &= vbTab & "Rhino.Messagebox ""Error Encountered"",,""Orca3D Offset Table""" & vbCrLf
    script &= "End If" & vbCrLf
    ' The Sub runs in fixed stages that share its local variables: read axis directions, collect
    ' curves, classify them by plane, check counts, bubble-sort each set, intersect stations with
    ' the other curves, build the two print arrays, then fill Excel. Each stage relies on the
    ' counts and parallel arrays filled by the stages before it.
    script &= "Sub OffsetTable(successful)" & vbCrLf
    script &= vbTab & "'Version 1.06" & vbCrLf
    script &= vbTab & "'August 12, 2008" & vbCrLf
    script &= vbTab & "'Revised: April 19, 2010" & vbCrLf
    script &= vbTab & "'Revised: April 22, 2010" & vbCrLf
    script &= vbTab & "'Revised: February 16, 2011" & vbCrLf
    script &= vbTab & "'Revised: May 10, 2011      VERSION 1.07" & vbCrLf
    ' With Resume Next in force inside the Sub, a failing statement is skipped and execution
    ' carries on with the next one; testing Err is how failures are noticed, first after the
    ' plug-in lookup and again just before the success message.
    script &= vbTab & "On Error Resume Next" & vbCrLf
    script &= vbTab & vbCrLf
    ' orcaFound starts True and is cleared only by a failed plug-in lookup; it then decides both
    ' where the axis directions come from and which popup menu is shown.
    script &= vbTab & "Dim orcaFound" & vbCrLf
    script &= vbTab & "orcaFound = True" & vbCrLf
    script &= "  " & vbCrLf
    script &= vbTab & "Dim orcaPlugIn" & vbCrLf
    ' A failed lookup sets Err, which Resume Next leaves for the If below to test. orcaFound then
    ' becomes False, and Err.Clear resets Err so the Err check near the end is not tripped by this
    ' expected miss.
    script &= vbTab & "Set orcaPlugIn = Rhino.GetPluginObject(""Orca3D"")" & vbCrLf
    script &= vbTab & "If err Then" & vbCrLf
    script &= vbTab & vbTab & "orcaFound = False" & vbCrLf
    script &= vbTab & vbTab & "Err.Clear" & vbCrLf
    script &= vbTab & "End If" & vbCrLf
    ' Set False before any work, so that any exit that does not set it again counts as a failure
    ' to the caller.
    script &= vbTab & "successful=False" & vbCrLf
    ' arrItems and arrModes hold the three menu entries (indices 0 to 2) used when the plug-in is
    ' present; arrItems2 and arrModes2 hold the two entries used without it.
    script &= vbTab & "Dim arrItems(2), arrModes(2), arrItems2(1), arrModes2(1), intResult" & vbCrLf
    script &= vbTab & "Dim NumberOfCurves, NumberOfStations, NumberOfButtocks, NumberOfWaterlines, NumberOf3DCurves " & vbCrLf
    script &= vbTab & "Dim arrXaxis, arrYaxis, arrZaxis, arrplane   'unit vectors for each axis" & vbCrLf
    script &= vbTab & "Dim arrAllCurves, arrCurves, arrStations(), arrButtocks(),arrWaterlines(),arr3DCurves()" & vbCrLf
    script &= vbTab & "Dim StrObject, StrObject2  " & vbCrLf
    script &= vbTab & "Dim i,j,k,a " & vbCrLf
    script &= vbTab & "Dim arrXvalue(), arrYvalue(), arrZvalue() 'holds the constant value for each curve" & vbCrLf
    script &= vbTab & "Dim arrStartPoint  'holds the coordinates of a point on the curve, used to construct a plane to determine the curve type" & vbCrLf
    script &= vbTab & "Dim dblHolder, strCurveHolder 'for the bubble sort" & vbCrLf
    script &= vbTab & "Dim arrIntersectB, arrIntersectW" & vbCrLf
    script &= vbTab & "Dim ButtockHeights, WLHalfBreadths" & vbCrLf
    script &= vbTab & "Dim NumberOfButtockHts, NumberOfWaterlineHB" & vbCrLf
    script &= vbTab & "Dim ButtockPrint" & vbCrLf
    script &= vbTab & "Dim Longl,Trans,Vert" & vbCrLf
    script &= "  " & vbCrLf
    script &= vbTab & "'Initialize  " & vbCrLf
    script &= vbTab & "NumberOfCurves = 0 'sets the default number of curves to zero" & vbCrLf
    script &= vbTab & "NumberOfStations = 0" & vbCrLf
    script &= vbTab & "NumberOfButtocks = 0" & vbCrLf
    script &= vbTab & "NumberOfWaterlines = 0" & vbCrLf
    script &= vbTab & "NumberOf3DCurves = 0" & vbCrLf
    script &= "    " & vbCrLf
    script &= vbTab & "Dim updirection" & vbCrLf
    script &= vbTab & "Dim fwddirection" & vbCrLf
    script &= vbTab & "Dim stardirection" & vbCrLf
    ' With the plug-in present, its up, forward and starboard vectors are copied component by
    ' component into plain three-element arrays, the form the rest of the script indexes. Without
    ' it, up is +Z, forward is -X and starboard is +Y, each unitized.
    script &= vbTab & "If (orcaFound) Then" & vbCrLf
    script &= vbTab & vbTab & "Dim vectorup, vectorfwd, vectorstbd" & vbCrLf
    script &= vbTab & vbTab & "Set vectorup = orcaPlugin.UpVector" & vbCrLf
    script &= vbTab & vbTab & "updirection = Array(vectorup.x, vectorup.y, vectorup.z)" & vbCrLf
    script &= vbTab & vbTab & "Set vectorfwd = orcaPlugin.ForwardVector" & vbCrLf
    script &= vbTab & vbTab & "fwddirection = Array(vectorfwd.x, vectorfwd.y, vectorfwd.z)" & vbCrLf
    script &= vbTab & vbTab & "Set vectorstbd = orcaPlugin.StarboardVector" & vbCrLf
    script &= vbTab & vbTab & "stardirection = Array(vectorstbd.x, vectorstbd.y, vectorstbd.z)" & vbCrLf
    script &= vbTab & "Else" & vbCrLf
    script &= vbTab & vbTab & "updirection = Rhino.VectorUnitize(Array(0,0,1))" & vbCrLf
    script &= vbTab & vbTab & "fwddirection = Rhino.VectorUnitize(Array(-1,0,0))" & vbCrLf
    script &= vbTab & vbTab & "stardirection = Rhino.VectorUnitize(Array(0,1,0))" & vbCrLf
    script &= vbTab & "End If" & vbCrLf
    script &= vbTab & vbCrLf
    ' arrXaxis, arrYaxis and arrZaxis are the longitudinal, transverse and vertical directions,
    ' used later as frame axes when building the three test planes for each curve.
    script &= vbTab & "arrXaxis = Array(fwddirection(0),fwddirection(1),fwddirection(2))" & vbCrLf
    script &= vbTab & "arrYaxis = Array(stardirection(0),stardirection(1),stardirection(2))" & vbCrLf
    script &= vbTab & "arrZaxis = Array(updirection(0),updirection(1),updirection(2))  " & vbCrLf
    script &= vbTab & vbCrLf
    script &= " " & vbCrLf
    ' Longl, Trans and Vert record which coordinate index (0, 1 or 2) each direction runs along.
    ' Each component is tested in order, so a later nonzero component overrides an earlier one.
    ' With the defaults, forward (-1,0,0) gives Longl = 0, starboard (0,1,0) gives Trans = 1 and
    ' up (0,0,1) gives Vert = 2. These indices select each curve's constant coordinate and the
    ' height or half-breadth taken from each intersection point.
    script &= vbTab & "If(fwddirection(0) <> 0) Then" & vbCrLf
    script &= vbTab & vbTab & "Longl = 0" & vbCrLf
    script &= vbTab & "End If" & vbCrLf
    script &= vbTab & "If(fwddirection(1) <> 0) Then" & vbCrLf
    script &= vbTab & vbTab & "Longl = 1" & vbCrLf
    script &= vbTab & "End If" & vbCrLf
    script &= vbTab & "If(fwddirection(2) <> 0) Then" & vbCrLf
    script &= vbTab & vbTab & "Longl = 2" & vbCrLf
    script &= vbTab & "End If" & vbCrLf
    script &= vbTab & "If(updirection(0) <> 0) Then" & vbCrLf
    script &= vbTab & vbTab & "Vert = 0" & vbCrLf
    script &= vbTab & "End If" & vbCrLf
    script &= vbTab & "If(updirection(1) <> 0) Then" & vbCrLf
    script &= vbTab & vbTab & "Vert = 1" & vbCrLf
    script &= vbTab & "End If" & vbCrLf
    script &= vbTab & "If(updirection(2) <> 0) Then" & vbCrLf
    script &= vbTab & vbTab & "Vert = 2" & vbCrLf
    script &= vbTab & "End If" & vbCrLf
    script &= vbTab & "If(stardirection(0) <> 0) Then" & vbCrLf
    script &= vbTab & vbTab & "Trans = 0" & vbCrLf
    script &= vbTab & "End If" & vbCrLf
    script &= vbTab & "If(stardirection(1) <> 0) Then" & vbCrLf
    script &= vbTab & vbTab & "Trans = 1" & vbCrLf
    script &= vbTab & "End If" & vbCrLf
    script &= vbTab & "If(stardirection(2) <> 0) Then" & vbCrLf
    script &= vbTab & vbTab & "Trans = 2" & vbCrLf
    script &= vbTab & "End If" & vbCrLf
    script &= "  " & vbCrLf
    script &= vbTab & "'Select the curves  " & vbCrLf
    script &= vbTab & vbCrLf
    ' The plug-in menu adds a choice that keeps only its own section curves, so the two menus
    ' differ in length and the same intResult means different things in each. The branches below
    ' handle this by testing orcaFound together with intResult.
    script &= vbTab & "If (orcaFound) Then" & vbCrLf
    script &= vbTab & vbTab & "arrItems(0) = ""Include all Curves""   " & vbTab & vbTab & ": arrModes(0) = 2 " & vbCrLf
    script &= vbTab & vbTab & "arrItems(1) = ""Include Orca3D Curves Only""  : arrModes(1) = 0 " & vbCrLf
    script &= vbTab & vbTab & "arrItems(2) = ""Select Curves to include""    : arrModes(2) = 0" & vbCrLf
    script &= vbTab & vbTab & "intResult = Rhino.PopupMenu(arrItems, arrModes)" & vbCrLf
    script &= vbTab & "Else" & vbCrLf
    script &= vbTab & vbTab & "arrItems2(0) = ""Include all Curves""   " & vbTab & vbTab & ": arrModes2(0) = 2 " & vbCrLf
    script &= vbTab & vbTab & "arrItems2(1) = ""Select Curves to include""    : arrModes2(1) = 0" & vbCrLf
    script &= vbTab & vbTab & "intResult = Rhino.PopupMenu(arrItems2, arrModes2)" & vbCrLf
    script &= vbTab & "End If" & vbCrLf
    ' intResult is used as the zero-based position of the chosen entry. 0 is the first entry in
    ' both menus, so all curves are taken. With the plug-in, 1 keeps its sections and 2 asks the
    ' user to pick; without it, 1 asks the user to pick. Any other value leaves arrCurves
    ' unassigned, and the IsArray test below turns that into the no-curves message.
    script &= vbTab & "If (intResult = 0) Then 'Select all of the curves in the model" & vbCrLf
    ' Type filter 4 is the same filter passed to GetObjects in the picking branch, so every route
    ' gathers the same kind of object.
    script &= vbTab & vbTab & "arrCurves = Rhino.ObjectsByType (4)" & vbCrLf
    script &= vbTab & "ElseIf (orcaFound And intResult = 1) Then 'Select only Orca3D curves" & vbCrLf
    script &= vbTab & vbTab & "arrAllCurves = Rhino.ObjectsByType (4)" & vbCrLf
    script &= vbTab & vbTab & "NumberOfOrcaCurves = 0" & vbCrLf
    ' arrCurves is first sized to hold every curve, since all of them could match. Matches are
    ' packed at the front by using the running count as the index, and the array is then trimmed
    ' to that count.
    script &= vbTab & vbTab & "ReDim arrCurves(UBound(arrAllCurves))" & vbCrLf
    script &= vbTab & vbTab & "For i=0 To UBound(arrAllCurves) 'cull the Orca3D sections from the list of all curves" & vbCrLf
    script &= vbTab & vbTab & vbTab & "strObject= arrAllCurves(i)" & vbCrLf
    ' A curve is kept only when its object description equals this exact string; VBScript's = on
    ' strings is a binary comparison, so a description differing only in case is left out.
    script &= vbTab & vbTab & vbTab & "If Rhino.ObjectDescription (strObject)= ""Orca3D section"" Then" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "NumberOfOrcaCurves = NumberOfOrcaCurves + 1" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "arrCurves(NumberOfOrcaCurves-1)=arrAllCurves(i)" & vbCrLf
    script &= vbTab & vbTab & vbTab & "End If" & vbTab & vbTab & vbTab & vbCrLf
    script &= vbTab & vbTab & "Next " & vbCrLf
    ' Trims arrCurves to the matches found. With no matches, the count test below shows a message
    ' and exits with successful still False, so the caller's error box follows it.
    script &= vbTab & vbTab & "ReDim Preserve arrCurves(NumberOfOrcaCurves-1)" & vbCrLf
    script &= vbTab & vbTab & "If NumberOfOrcaCurves = 0 Then" & vbCrLf
    script &= vbTab & vbTab & vbTab & "Rhino.Messagebox ""No Orca3D Sections.""" & vbCrLf
    script &= vbTab & vbTab & vbTab & "Exit Sub" & vbCrLf
    script &= vbTab & vbTab & "End If" & vbCrLf
    ' The picking route covers the third entry of the plug-in menu and the second entry of the
    ' plain menu, which are the same action at different positions.
    script &= vbTab & "ElseIf ((orcaFound And intResult = 2) Or (Not orcaFound And intResult = 1)) Then 'prompt the user to select the curves to be included" & vbCrLf
    script &= vbTab & vbTab & "arrCurves = Rhino.GetObjects (""Select the curves to be included."", 4) " & vbCrLf
    script &= vbTab & "End If" & vbCrLf
    script &= vbTab & "'arrCurves = Rhino.ObjectsByType (4) 'Select all of the curves in the model" & vbCrLf
    script &= vbTab & "'ReDim arrCurves(UBound(arrAllCurves))" & vbCrLf
    script &= vbTab & "'If IsNull(arrCurves) Then Exit Sub" & vbCrLf
    ' Every later stage sits inside this IsArray test. A non-array arrCurves, from an unmatched
    ' menu choice or a pick that yields no array, goes to the Else branch at the end of the Sub.
    script &= vbTab & "If IsArray(arrCurves) Then" & vbCrLf
    ' Each bucket and each value array gets as many slots as there are curves, because every curve
    ' could land in one bucket. Only the first NumberOfStations, NumberOfButtocks,
    ' NumberOfWaterlines or NumberOf3DCurves slots are filled and read later.
    script &= vbTab & vbTab & "ReDim arrStations(UBound(arrCurves))" & vbCrLf
    script &= vbTab & vbTab & "ReDim arrButtocks(UBound(arrCurves))" & vbCrLf
    script &= vbTab & vbTab & "ReDim arrWaterlines(UBound(arrCurves))" & vbCrLf
    script &= vbTab & vbTab & "ReDim arr3DCurves(UBound(arrCurves))" & vbCrLf
    script &= vbTab & vbTab & "ReDim arrXvalue(UBound(arrCurves))" & vbCrLf
    script &= vbTab & vbTab & "ReDim arrYvalue(UBound(arrCurves))" & vbCrLf
    script &= vbTab & vbTab & "ReDim arrZvalue(UBound(arrCurves))" & vbCrLf
    script &= vbTab & vbTab & "ReDim arrEndPoints(UBound(arrCurves))" & vbCrLf
    script &= "    " & vbCrLf
    script &= "  " & vbCrLf
    script &= vbTab & vbTab & "'Find the total number of curves, and the number of each type." & vbCrLf
    script &= vbTab & vbTab & "'Put the curves into arrays by type, and create arrays with the constant value" & vbCrLf
    script &= vbTab & vbTab & "'of each curve (e.g. X value for the stations), so that the curves can be sorted" & vbCrLf
    script &= vbTab & vbTab & "'into ascending order." & vbCrLf
    ' NumberOfCurves is increased at the top of each pass, so NumberOfCurves-1 is the index of
    ' StrObject in arrCurves. The buckets below copy arrCurves(NumberOfCurves-1), which is the
    ' same curve.
    script &= vbTab & vbTab & "For Each StrObject In arrCurves 'Adds 1 for each curve selected" & vbCrLf
    script &= vbTab & vbTab & vbTab & "NumberOfCurves = NumberOfCurves + 1" & vbCrLf
    ' Non-planar curves go straight to the 3D bucket. Planar ones are tested against three axis
    ' planes through their own start point in the order station, buttock, waterline, and the first
    ' plane that holds the curve decides its type.
    script &= vbTab & vbTab & vbTab & "If Rhino.isCurvePlanar(StrObject) Then" & vbCrLf
    script &= "        " & vbCrLf
    ' The start point serves both as the origin of each test plane and as the source of the
    ' curve's constant coordinate, which holds because a curve lying in an axis plane has the same
    ' value of that coordinate at every point.
    script &= vbTab & vbTab & vbTab & vbTab & "arrStartPoint = Rhino.CurveStartPoint(StrObject)" & vbCrLf
    script &= "        " & vbCrLf
    ' Spanned by the transverse and vertical axes, this plane is normal to the longitudinal
    ' direction, so a curve lying in it is a station. Example with default axes: a curve starting
    ' at (12.5, 3, 1) in the plane x = 12.5 is a station with arrXvalue 12.5, read as
    ' arrStartPoint(Longl) = arrStartPoint(0).
    script &= vbTab & vbTab & vbTab & vbTab & "arrplane = Rhino.PlaneFromFrame (arrStartPoint, arrYaxis, arrZaxis) 'station plane        " & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "If Rhino.IsCurveInPlane(StrObject, arrplane) Then ' it's a station" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & "'Add curve to station array" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & "NumberOfStations = NumberOfStations + 1 'adds to station number" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & "arrStations(NumberOfStations-1) = arrCurves(NumberOfCurves-1) 'places the curve in the station array" & vbCrLf
    ' arrXvalue is indexed by the station count, not by curve index, so it runs parallel to
    ' arrStations; the sort below swaps both arrays together to keep each value beside its curve.
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & "arrXvalue(NumberOfStations-1) =  arrStartPoint(Longl)" & vbCrLf
    script &= "                     " & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "Else 'check to see if it's a buttock        " & vbCrLf
    ' Spanned by the longitudinal and vertical axes, this plane fixes the transverse coordinate,
    ' so arrYvalue records arrStartPoint(Trans) for each buttock, kept in step with arrButtocks.
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & "arrplane = Rhino.PlaneFromFrame (arrStartPoint, arrXaxis, arrZaxis) 'buttock plane        " & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & "If Rhino.IsCurveInPlane(StrObject, arrplane) Then ' it's a buttock" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "'Add curve to buttock array" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "NumberOfButtocks = NumberOfButtocks + 1" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "arrButtocks(NumberOfButtocks-1) = arrCurves(NumberOfCurves-1)      " & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "arrYvalue(NumberOfButtocks-1) =  arrStartPoint(Trans)" & vbCrLf
    script &= "                                                  " & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & "Else        " & vbCrLf
    ' Spanned by the longitudinal and transverse axes, this plane fixes the vertical coordinate;
    ' arrZvalue keeps arrStartPoint(Vert) in step with arrWaterlines.
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "arrplane = Rhino.PlaneFromFrame (arrStartPoint, arrXaxis, arrYaxis)" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "If Rhino.IsCurveInPlane(StrObject, arrplane) Then ' it's a waterline" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "'Add curve to waterline array" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "NumberOfWaterlines = NumberOfWaterlines + 1" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "arrWaterlines(NumberOfWaterlines-1) = arrCurves(NumberOfCurves-1)" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "arrZvalue(NumberOfWaterlines-1) =  arrStartPoint(Vert)" & vbCrLf
    ' A planar curve lying in none of the three axis planes, such as a diagonal section, is
    ' treated the same as a non-planar one and joins the 3D bucket, which has no value array.
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "Else 'it's planar, but not a station, buttock, or waterline" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "NumberOf3DCurves = NumberOf3DCurves + 1" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "arr3DCurves(NumberOf3DCurves-1) = arrCurves(NumberOfCurves-1)          " & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "End If 'check for waterline" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & "End If 'check for buttock" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "End If 'check for station" & vbCrLf
    script &= vbTab & vbTab & vbTab & "Else ' it's a 3D curve (non-planar)          " & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "NumberOf3DCurves = NumberOf3DCurves + 1" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "arr3DCurves(NumberOf3DCurves-1) = arrCurves(NumberOfCurves-1)   " & vbCrLf
    script &= vbTab & vbTab & vbTab & "End If" & vbCrLf
    script &= vbTab & vbTab & "Next 'next curve" & vbCrLf
    script &= vbTab & vbTab & "Dim Proceed     " & vbCrLf
    ' The counts are shown to the user before anything is intersected or written, and the answer
    ' decides whether the run goes on.
    script &= vbTab & vbTab & "Proceed = Rhino.MessageBox(""Number of stations selected: "" & NumberOfStations & VbCrLf & ""Number of buttocks selected: "" & NumberOfButtocks & VbCrLf & ""Number of waterlines selected: "" & NumberOfWaterlines & VbCrLf & ""Number of 3D curves selected: "" & NumberOf3DCurves & VbCrLf & VbCrLf &""Create Excel Offset Table?"", 4, ""Orca3D Offset Table"")" & vbCrLf
    ' A Proceed value of 7 stops the run here; successful is set True first so the caller does not
    ' treat the user's choice as an error.
    script &= vbTab & vbTab & "If Proceed = 7 Then " & vbCrLf
    script &= vbTab & vbTab & vbTab & "Successful = True" & vbCrLf
    script &= vbTab & vbTab & vbTab & "Exit Sub" & vbCrLf
    script &= vbTab & vbTab & "End If" & vbCrLf
    ' Each validation exit also sets successful True, so only its own warning box appears. At
    ' least one station is needed because stations are the curves that every other curve is
    ' intersected with.
    script &= vbTab & vbTab & "If NumberofStations < 1 Then" & vbCrLf
    script &= vbTab & vbTab & vbTab & "Rhino.MessageBox ""Number of Stations must be >=1"" & vbCrLf & ""Please check your inputs and try again."",48,""Orca3D Offset Table""" & vbCrLf
    script &= vbTab & vbTab & vbTab & "Successful = True" & vbCrLf
    script &= vbTab & vbTab & vbTab & "Exit Sub" & vbCrLf
    script &= vbTab & vbTab & "End If" & vbCrLf
    ' Without any buttock, waterline or 3D curve there is nothing to intersect the stations with,
    ' so neither table could have a data column.
    script &= vbTab & vbTab & "If NumberofButtocks + NumberofWaterlines + Numberof3DCurves < 1 Then" & vbCrLf
    script &= vbTab & vbTab & vbTab & "Rhino.MessageBox ""Must have at least one Buttock, Waterline, or 3D Curve"" & vbCrLf & ""Please check your inputs and try again."",48,""Orca3D Offset Table""" & vbCrLf
    script &= vbTab & vbTab & vbTab & "Successful = True" & vbCrLf
    script &= vbTab & vbTab & vbTab & "Exit Sub" & vbCrLf
    script &= vbTab & vbTab & "End If" & vbCrLf
    ' The limit of 24 keeps each table within single-letter Excel columns. The last column index
    ' is NumberOfButtocks+NumberOf3DCurves+1, and with a sum of 24, ChrW(24+1+65) is ChrW(90), the
    ' letter Z. The waterline check below applies the same bound to its own table.
    script &= vbTab & vbTab & "If NumberOfButtocks + NumberOf3DCurves > 24 Then" & vbCrLf
    script &= vbTab & vbTab & vbTab & "Rhino.MessageBox ""Number of Buttocks + Number of 3D Curves must not exceed 24"" & vbCrLf & ""Please check your inputs and try again."",48,""Orca3D Offset Table""" & vbCrLf
    script &= vbTab & vbTab & vbTab & "Successful = True" & vbCrLf
    script &= vbTab & vbTab & vbTab & "Exit Sub " & vbCrLf
    script &= vbTab & vbTab & "End If  " & vbCrLf
    script &= vbTab & vbTab & "If NumberOfWaterlines + NumberOf3DCurves > 24 Then" & vbCrLf
    script &= vbTab & vbTab & vbTab & "Rhino.MessageBox ""Number of Waterlines + Number of 3D Curves must not exceed 24"" & vbCrLf & ""Please check your inputs and try again."",48,""Orca3D Offset Table""" & vbCrLf
    script &= vbTab & vbTab & vbTab & "Successful = True" & vbCrLf
    script &= vbTab & vbTab & vbTab & "Exit Sub " & vbCrLf
    script &= vbTab & vbTab & "End If   " & vbCrLf
    script &= "   " & vbCrLf
    script &= vbTab & vbTab & "'Now sort the curves" & vbCrLf
    ' Bubble sort into ascending arrXvalue, swapping the matching entries of arrStations in step.
    ' Example: values 5, 2, 8 become 2, 5, 8 in the first pass (5 and 2 swap, 5 and 8 stay), and
    ' the second pass changes nothing. With one station the outer loop runs from 0 to 1 with Step
    ' -1, so it runs zero times.
    script &= vbTab & vbTab & "For i = (NumberOfStations-1) To 1 Step -1" & vbCrLf
    script &= vbTab & vbTab & vbTab & "For a = 0 To (i - 1) " & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "If arrXvalue(a) > arrXvalue(a + 1) Then ' If the element is greater than the element following it, exchange the two elements." & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & "dblHolder = arrXvalue(a + 1)" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & "arrXvalue(a + 1) = arrXvalue(a)" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & "arrXvalue(a) = dblHolder" & vbCrLf
    script &= "               " & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & "strCurveHolder = arrStations(a + 1)" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & "arrStations(a + 1) = arrStations(a)" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & "arrStations(a) = strCurveHolder" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "End If" & vbCrLf
    script &= vbTab & vbTab & vbTab & "Next" & vbCrLf
    script &= vbTab & vbTab & "Next" & vbCrLf
    ' The guard skips the sort when there are no buttocks; with one buttock the loops do not run,
    ' as with a single station.
    script &= vbTab & vbTab & "If NumberofButtocks Then        " & vbCrLf
    script &= vbTab & vbTab & vbTab & "For i = (NumberOfButtocks-1) To 1 Step -1" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "For a = 0 To (i - 1) " & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & "If arrYvalue(a) > arrYvalue(a + 1) Then ' If the element is greater than the element following it, exchange the two elements." & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "dblHolder = arrYvalue(a + 1)" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "arrYvalue(a + 1) = arrYvalue(a)" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "arrYvalue(a) = dblHolder" & vbCrLf
    script &= "               " & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "strCurveHolder = arrButtocks(a + 1)" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "arrButtocks(a + 1) = arrButtocks(a)" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "arrButtocks(a) = strCurveHolder" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & "End If" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "Next" & vbCrLf
    script &= vbTab & vbTab & vbTab & "Next" & vbCrLf
    script &= vbTab & vbTab & "End If" & vbCrLf
    script &= vbTab & vbTab & "If NumberofWaterlines Then" & vbCrLf
    script &= vbTab & vbTab & vbTab & "For i = (NumberOfWaterlines-1) To 1 Step -1" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "For a = 0 To (i - 1) " & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & "If arrZvalue(a) > arrZvalue(a + 1) Then ' If the element is greater than the element following it, exchange the two elements." & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "dblHolder = arrZvalue(a + 1)" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "arrZvalue(a + 1) = arrZvalue(a)" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "arrZvalue(a) = dblHolder" & vbCrLf
    script &= "               " & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "strCurveHolder = arrWaterlines(a + 1)" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "arrWaterlines(a + 1) = arrWaterlines(a)" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "arrWaterlines(a) = strCurveHolder" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & "End If" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "Next" & vbCrLf
    script &= vbTab & vbTab & vbTab & "Next" & vbCrLf
    script &= vbTab & vbTab & "End If" & vbCrLf
    script &= vbTab & vbTab & "'end of bubble sort" & vbCrLf
    script &= vbTab & vbTab & "'Now find the intersections" & vbCrLf
    ' NumberOfButtockHts holds, per station and per column, how many crossings were found;
    ' ButtockHeights holds the crossings, with its third index for up to four (0 to 3) and its
    ' last for three stored coordinates. Columns 0 to NumberOfButtocks-1 are buttocks, the rest 3D
    ' curves. When there are no buttock or 3D columns, both stay unsized and every later buttock
    ' stage is skipped by the same test.
    script &= vbTab & vbTab & "If NumberofButtocks Or Numberof3DCurves Then" & vbCrLf
    script &= vbTab & vbTab & vbTab & "ReDim NumberOfButtockHts(NumberOfStations-1, NumberOfButtocks+NumberOf3DCurves-1)" & vbCrLf
    script &= vbTab & vbTab & vbTab & "ReDim ButtockHeights(NumberOfStations-1, NumberOfButtocks+NumberOf3DCurves-1,3,2)" & vbCrLf
    script &= vbTab & vbTab & "End If" & vbCrLf
    ' The waterline counterparts use the same layout: columns 0 to NumberOfWaterlines-1 are
    ' waterlines and the rest are 3D curves.
    script &= vbTab & vbTab & "If NumberofWaterlines Or Numberof3DCurves Then" & vbCrLf
    script &= vbTab & vbTab & vbTab & "ReDim NumberOfWaterlineHB(NumberOfStations-1, NumberOfWaterlines+NumberOf3DCurves-1)" & vbCrLf
    script &= vbTab & vbTab & vbTab & "ReDim WLHalfBreadths(NumberOfStations-1, NumberOfWaterlines+NumberOf3DCurves-1,3,2)" & vbCrLf
    script &= vbTab & vbTab & "End If" & vbCrLf
    script &= " " & vbCrLf
    ' Each station is intersected with every buttock and 3D curve for the buttock table, then with
    ' every waterline and 3D curve for the waterline table, so each 3D curve contributes a column
    ' to both tables.
    script &= vbTab & vbTab & "For i = 0 To NumberOfStations-1 Step 1 " & vbCrLf
    script &= vbTab & vbTab & vbTab & "If NumberofButtocks Or Numberof3DCurves Then" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "'get all of the buttock heights" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "For j = 0 To NumberOfButtocks-1 Step 1 " & vbCrLf
    ' Stations and buttocks are already sorted at this point, so i and j follow ascending station
    ' and buttock values, and the table rows and columns come out in that order.
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & "arrIntersectB = Rhino.CurveCurveIntersection (arrStations(i), arrButtocks(j))" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & "If IsArray(arrIntersectB) Then       " & vbCrLf
    ' The number of rows in the intersection result is the number of crossings. A non-array result
    ' stores 0 instead, so every cell of NumberOfButtockHts for the columns visited is assigned
    ' before the print stage reads it.
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "NumberOfButtockHts(i,j) = (UBound(arrIntersectB,1)-LBound(arrIntersectB,1)+1)" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "For a = 0 To UBound(arrIntersectB,1)" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "'orientation 0,1,2" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "ButtockHeights(i,j,a,0)=arrXvalue(i)" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "ButtockHeights(i,j,a,1)=arrYvalue(j)" & vbCrLf
    ' Column 1 of each result row is used as a coordinate array, and only its Vert component is
    ' kept as the height; the print stage reads only this last index of ButtockHeights.
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "ButtockHeights(i,j,a,2)=arrIntersectB(a,1)(Vert)             " & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "Next" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & "Else" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "NumberOfButtockHts(i,j) = 0" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & "End If" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "Next" & vbCrLf
    ' 3D curves take the columns after the buttocks, so column j maps to
    ' arr3DCurves(j-NumberOfButtocks). Example: with 2 buttocks and one 3D curve, column 2 is
    ' arr3DCurves(0).
    script &= vbTab & vbTab & vbTab & vbTab & "For j = NumberOfButtocks To NumberOfButtocks + NumberOf3DCurves-1 Step 1 'get the heights of 3D curve intersections" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & "arrIntersectB = Rhino.CurveCurveIntersection (arrStations(i), arr3DCurves(j-NumberOfButtocks))" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & "If IsArray(arrIntersectB) Then       " & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "NumberOfButtockHts(i,j) = (UBound(arrIntersectB,1)-LBound(arrIntersectB,1)+1)" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "For a = 0 To UBound(arrIntersectB,1)" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "'orientation 0,1,2            " & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "ButtockHeights(i,j,a,0)=arrXvalue(i)" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "ButtockHeights(i,j,a,1)=arrYvalue(j)" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "ButtockHeights(i,j,a,2)=arrIntersectB(a,1)(Vert)             " & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "Next" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & "Else" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "NumberOfButtockHts(i,j) = 0" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & "End If" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "Next" & vbCrLf
    script &= vbTab & vbTab & vbTab & "End If" & vbCrLf
    script &= vbTab & vbTab & vbTab & "If NumberofWaterlines Or Numberof3DCurves Then   " & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "'get all of the waterline half-breadths" & vbCrLf
    ' The waterline pass mirrors the buttock pass with its own counters and arrays; k runs over
    ' the waterlines first, then over the 3D curves from k = NumberOfWaterlines.
    script &= vbTab & vbTab & vbTab & vbTab & "For k = 0 To NumberOfWaterlines-1 Step 1 'for every station, the intersection point with a waterline is placed in the arrIntersectW array     " & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & "arrIntersectW = Rhino.CurveCurveIntersection (arrStations(i), arrWaterlines(k)) " & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & "If IsArray(arrIntersectW) Then       " & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "NumberOfWaterlineHB(i,k) = (UBound(arrIntersectW,1)-LBound(arrIntersectW,1)+1)" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "For a = 0 To UBound(arrIntersectW,1)" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "'orientation 0,1,2            " & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "WLHalfBreadths(i,k,a,0)=arrXvalue(i)" & vbCrLf
    ' For waterlines the kept value is the Trans component of the crossing point, which is the
    ' half-breadth printed later from index 1.
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "WLHalfBreadths(i,k,a,1)=arrIntersectW(a,1)(Trans)" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "WLHalfBreadths(i,k,a,2)=arrZvalue(k)" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "Next" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & "Else" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "NumberOfWaterlineHB(i,k) = 0" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & "End If" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "Next" & vbCrLf
    ' As for buttocks, column k maps to arr3DCurves(k-NumberOfWaterlines), so the 3D columns come
    ' after the waterlines.
    script &= vbTab & vbTab & vbTab & vbTab & "For k = NumberOfWaterlines To NumberOfWaterlines+NumberOf3DCurves-1 Step 1 'for every station, the intersection point with a waterline is placed in the arrIntersectW array     " & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & "arrIntersectW = Rhino.CurveCurveIntersection (arrStations(i), arr3DCurves(k-NumberOfWaterlines)) " & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & "If IsArray(arrIntersectW) Then       " & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "NumberOfWaterlineHB(i,k) = (UBound(arrIntersectW,1)-LBound(arrIntersectW,1)+1)" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "For a = 0 To UBound(arrIntersectW,1)" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "'orientation 0,1,2            " & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "WLHalfBreadths(i,k,a,0)=arrXvalue(i)" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "WLHalfBreadths(i,k,a,1)=arrIntersectW(a,1)(Trans)" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "WLHalfBreadths(i,k,a,2)=arrZvalue(k)" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "Next" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & "Else" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "NumberOfWaterlineHB(i,k) = 0" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & "End If" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "Next" & vbCrLf
    script &= vbTab & vbTab & vbTab & "End If" & vbCrLf
    script &= vbTab & vbTab & "Next" & vbCrLf
    ' The print array must be sized before it is filled, so the row count is summed first: each
    ' station takes as many rows as the largest crossing count among its columns.
    script &= vbTab & vbTab & "If NumberofButtocks Or Numberof3DCurves Then" & vbCrLf
    script &= vbTab & vbTab & vbTab & "'Now print out a table of Buttock Heights" & vbCrLf
    script &= vbTab & vbTab & vbTab & "'Find the total number of rows in the table" & vbCrLf
    script &= vbTab & vbTab & vbTab & "TotalPrintRows=0" & vbCrLf
    script &= vbTab & vbTab & vbTab & "For i = 0 To NumberOfStations-1" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "'Find the max number of buttock intersections at this station; this is the number of print rows for this station" & vbCrLf
    ' Example: a station whose columns found 1, 2 and 0 crossings needs 2 rows. Starting from
    ' column 0 and keeping the maximum over all columns yields that value, and a station with no
    ' crossings at all adds 0 rows and so does not appear in the table.
    script &= vbTab & vbTab & vbTab & vbTab & "NumberOfPrintRows = NumberOfButtockHts(i,0) 'start with the first buttock" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "For j=0 To NumberOfButtocks + NumberOf3DCurves - 1" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & "If NumberOfButtockHts(i,j) > NumberOfPrintRows Then NumberOfPrintRows=NumberOfButtockHts(i,j)" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "Next" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "TotalPrintRows = TotalPrintRows + NumberOfPrintRows " & vbCrLf
    script &= vbTab & vbTab & vbTab & "Next" & vbCrLf
    script &= "  " & vbCrLf
    script &= vbTab & vbTab & vbTab & "'Put the data in the ButtockPrint table array" & vbCrLf
    script &= vbTab & vbTab & vbTab & "'First the Header Row" & vbCrLf
    ' ButtockPrint has rows 0 to TotalPrintRows and columns 0 to
    ' NumberOfButtocks+NumberOf3DCurves+1. Row 0 is the header, column 0 and the last column both
    ' hold the station value, and each column between holds one buttock or 3D curve. Example: 2
    ' buttocks and one 3D curve give columns 0 to 4.
    script &= vbTab & vbTab & vbTab & "ReDim ButtockPrint (TotalPrintRows,NumberOfButtocks + NumberOf3DCurves + 1)  " & vbCrLf
    script &= vbTab & vbTab & vbTab & "ButtockPrint (0,0) = ""Station""" & vbCrLf
    script &= vbTab & vbTab & vbTab & "For i = 1 To NumberOfButtocks" & vbCrLf
    ' Buttock headers are their sorted transverse offsets, so header i sits over data column i,
    ' which holds the crossings of buttock i-1.
    script &= vbTab & vbTab & vbTab & vbTab & "ButtockPrint(0,i) = arrYValue(i-1)" & vbCrLf
    script &= vbTab & vbTab & vbTab & "Next" & vbCrLf
    script &= vbTab & vbTab & vbTab & "For i=NumberOfButtocks + 1 To NumberOfButtocks + NumberOf3DCurves" & vbCrLf
    ' A 3D curve column is headed by the object's name, or by the word Curve when the name is
    ' empty.
    script &= vbTab & vbTab & vbTab & vbTab & "If Rhino.Objectname(arr3DCurves(i-NumberOfButtocks-1)) <> Empty Then" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & "ButtockPrint(0,i) = Rhino.Objectname(arr3DCurves(i-NumberOfButtocks-1))" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "Else" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & "ButtockPrint(0,i) = ""Curve""" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "End If" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbCrLf
    script &= vbTab & vbTab & vbTab & "Next " & vbCrLf
    ' The last column is headed Station as well, matching column 0.
    script &= vbTab & vbTab & vbTab & "ButtockPrint (0,NumberOfButtocks + NumberOf3DCurves + 1) = ""Station""" & vbCrLf
    script &= vbTab & vbTab & vbTab & "'Now the data rows" & vbCrLf
    ' PrintRow counts rows across all stations and is increased before each write, so data starts
    ' at row 1 under the header.
    script &= vbTab & vbTab & vbTab & "PrintRow=0" & vbCrLf
    script &= vbTab & vbTab & vbTab & "For i = 0 To NumberOfStations-1" & vbCrLf
    ' The row count per station is worked out the same way as in the sizing pass, so PrintRow ends
    ' exactly at TotalPrintRows.
    script &= vbTab & vbTab & vbTab & vbTab & "NumberOfPrintRows = NumberOfButtockHts(i,0) 'start with the first buttock" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "For j=0 To NumberOfButtocks + NumberOf3DCurves - 1" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & "If NumberOfButtockHts(i,j) > NumberOfPrintRows Then NumberOfPrintRows=NumberOfButtockHts(i,j)" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "Next  " & vbCrLf
    ' Print row a for this station takes the a-th crossing from every column. Example: counts 1,
    ' 2, 0 give two rows; row 1 has values in the first two columns and a blank in the third, and
    ' row 2 has a value only in the second. The station value is written on the first row only, in
    ' both end columns.
    script &= vbTab & vbTab & vbTab & vbTab & "For a = 1 To NumberOfPrintRows" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & "PrintRow = PrintRow + 1" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & "If a = 1 Then" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "ButtockPrint (PrintRow ,0) = ArrXvalue(i) 'put the station value in column 0" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & "Else" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "ButtockPrint (PrintRow ,0) = "" "" 'don't repeat the station value" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & "End If" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & "For j = 0 To NumberOfButtocks + NumberOf3DCurves - 1      " & vbCrLf
    ' A column with fewer than a crossings gets a single-space string rather than being left
    ' Empty, so every cell of the row is assigned while the cell still looks blank.
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "If NumberOfButtockHts(i,j)>=a Then" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "ButtockPrint (PrintRow,j+1) = (ButtockHeights(i,j,a-1,2))" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "Else 'This buttock does not have an intersection, so just put in blanks" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "ButtockPrint (PrintRow,j+1) = "" """ & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "End If" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & "Next 'j" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & "If a = 1 Then" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "ButtockPrint (PrintRow ,NumberOfButtocks + NumberOf3DCurves + 1) = ArrXvalue(i) 'put the station value in the last column" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & "Else" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "ButtockPrint (PrintRow ,NumberOfButtocks + NumberOf3DCurves + 1) = "" "" 'don't repeat the station value" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & "End If " & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & "'Rhino.MessageBox(""station: "" & i & VbCrLf & ""PrintRow "" & PrintRow & VbCrLf & ""Number of Print Rows for this buttock: "" & NumberOfPrintRows & VbCrLf & ""a: "" & a)    " & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "Next 'a" & vbCrLf
    script &= vbTab & vbTab & vbTab & "Next 'i" & vbCrLf
    script &= vbTab & vbTab & "End If" & vbCrLf
    ' The waterline table is built the same way as the buttock table but from NumberOfWaterlineHB
    ' and WLHalfBreadths, with its own total TotalPrintRowsWL, so the two tables can have
    ' different row counts.
    script &= vbTab & vbTab & "If NumberofWaterlines Or Numberof3DCurves Then" & vbCrLf
    script &= vbTab & vbTab & vbTab & "'Now print out a table of Waterline Half Breadths" & vbCrLf
    script &= vbTab & vbTab & vbTab & "'Find the total number of rows in the table" & vbCrLf
    script &= vbTab & vbTab & vbTab & "TotalPrintRowsWL=0" & vbCrLf
    script &= vbTab & vbTab & vbTab & "For i = 0 To NumberOfStations-1" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "'Find the max number of waterline intersections at this station; this is the number of print rows for this station" & vbCrLf
    ' For the waterline table, the row count per station is taken from the waterline and 3D columns.
    script &= vbTab & vbTab & vbTab & vbTab & "NumberOfPrintRows = NumberOfWaterlineHB(i,0) 'start with the first waterline" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "For j=0 To NumberOfWaterlines + NumberOf3DCurves - 1" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & "If NumberOfWaterlineHB(i,j) > NumberOfPrintRows Then NumberOfPrintRows=NumberOfWaterlineHB(i,j)" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "Next" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "TotalPrintRowsWL = TotalPrintRowsWL + NumberOfPrintRows " & vbCrLf
    script &= vbTab & vbTab & vbTab & "Next" & vbCrLf
    script &= "  " & vbCrLf
    script &= vbTab & vbTab & vbTab & "'Put the data in the WaterlinePrint table array" & vbCrLf
    script &= vbTab & vbTab & vbTab & "'First the Header Row" & vbCrLf
    ' Same shape rule as ButtockPrint: a header row, station columns at both ends, one column per
    ' waterline then per 3D curve; the waterline headers are their sorted vertical values.
    script &= vbTab & vbTab & vbTab & "ReDim WaterlinePrint (TotalPrintRowsWL,NumberOfWaterlines+ NumberOf3DCurves +1)  " & vbCrLf
    script &= vbTab & vbTab & vbTab & "WaterlinePrint (0,0) = ""Station""" & vbCrLf
    script &= vbTab & vbTab & vbTab & "For i = 1 To NumberOfWaterlines" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "WaterlinePrint(0,i) = arrZValue(i-1)" & vbCrLf
    script &= vbTab & vbTab & vbTab & "Next" & vbCrLf
    script &= vbTab & vbTab & vbTab & "For i= NumberOfWaterlines +1 To NumberOfWaterlines + NumberOf3DCurves" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "'rhino.messagebox Rhino.Objectname(arr3DCurves(i-NumberOfWaterlines-1))" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "If Rhino.Objectname(arr3DCurves(i-NumberOfWaterlines-1)) <> Empty Then" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & "WaterlinePrint(0,i)= Rhino.Objectname(arr3DCurves(i-NumberOfWaterlines-1))" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "Else" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & "WaterlinePrint(0,i) = ""Curve""" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "End If" & vbCrLf
    script &= vbTab & vbTab & vbTab & "Next" & vbCrLf
    script &= vbTab & vbTab & vbTab & "WaterlinePrint (0,NumberOfWaterlines+NumberOf3DCurves+1) = ""Station""" & vbCrLf
    script &= vbTab & vbTab & vbTab & "'Now the data rows" & vbCrLf
    script &= vbTab & vbTab & vbTab & "PrintRow=0" & vbCrLf
    script &= vbTab & vbTab & vbTab & "For i = 0 To NumberOfStations-1" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "NumberOfPrintRows = NumberOfWaterlineHB(i,0) 'start with the first waterline" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "For j=0 To NumberOfWaterlines + NumberOf3DCurves - 1" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & "If NumberOfWaterlineHB(i,j) > NumberOfPrintRows Then NumberOfPrintRows=NumberOfWaterlineHB(i,j)" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "Next  " & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "For a = 1 To NumberOfPrintRows" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & "PrintRow = PrintRow + 1" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & "If a = 1 Then" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "WaterlinePrint (PrintRow ,0) = ArrXvalue(i) 'put the station value in column 0" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & "Else" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "WaterlinePrint (PrintRow ,0) = "" "" 'don't repeat the station value" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & "End If" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & "For j = 0 To NumberOfWaterlines+ NumberOf3DCurves  - 1      " & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "If NumberOfWaterlineHB(i,j)>=a Then" & vbCrLf
    ' Index 1 of WLHalfBreadths is the transverse coordinate taken from the crossing point, which
    ' is the half-breadth shown in the table.
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "WaterlinePrint (PrintRow,j+1) = (WLHalfBreadths(i,j,a-1,1))" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "Else 'This waterline does not have an intersection, so just put in blanks" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "WaterlinePrint (PrintRow,j+1) = "" """ & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "End If" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & "Next 'j" & vbCrLf
    ' The last column gets the station value on the first row of each station, as column 0 does.
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & "If a = 1 Then" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "WaterlinePrint (PrintRow ,NumberOfWaterlines+ NumberOf3DCurves +1) = ArrXvalue(i) 'put the station value in column 0" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & "Else" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "WaterlinePrint (PrintRow ,NumberOfWaterlines+ NumberOf3DCurves +1) = "" "" 'don't repeat the station value" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & "End If    " & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "Next 'a" & vbCrLf
    script &= vbTab & vbTab & vbTab & "Next 'i" & vbCrLf
    script &= vbTab & vbTab & "End If" & vbCrLf
    script &= " " & vbCrLf
    script &= vbTab & vbTab & "'Now Open Excel and put the data into worksheets" & vbCrLf
    script &= vbTab & vbTab & "' Launch Excel" & vbCrLf
    script &= vbTab & vbTab & "Dim app" & vbCrLf
    ' Excel is started through COM and made visible before any data is written, so the user sees
    ' the sheets as they are filled.
    script &= vbTab & vbTab & "Set app = CreateObject(""Excel.Application"") 'how do we check for failure here?" & vbCrLf
    script &= "    " & vbCrLf
    script &= vbTab & vbTab & "' Make it visible" & vbCrLf
    script &= vbTab & vbTab & "app.Visible = True" & vbCrLf
    script &= vbTab & vbTab & "'app.ReferenceStyle = -4150 'change to R1C1 format" & vbCrLf
    script &= " " & vbCrLf
    script &= vbTab & vbTab & "' Add a new workbook for the Buttock Heights" & vbCrLf
    script &= vbTab & vbTab & "Dim wb" & vbCrLf
    ' One workbook holds both tables: sheet 1 for buttock heights and sheet 2 for waterline
    ' half-breadths.
    script &= vbTab & vbTab & "Set wb = app.workbooks.add " & vbCrLf
    script &= vbTab & vbTab & "If NumberofButtocks Or NumberOf3DCurves Then " & vbCrLf
    ' The buttock sheet is filled only when there is a buttock or 3D column and at least one print
    ' row; otherwise sheet 1 is left as it is.
    script &= vbTab & vbTab & vbTab & "If TotalPrintRows Then  " & vbCrLf
    ' Selecting the sheet makes it the ActiveSheet that every Range call in this block goes
    ' through.
    script &= vbTab & vbTab & vbTab & vbTab & "wb.Sheets(1).Select  'i.e. ""Sheet1"" in English or ""Hoja1"" in Spanish" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "wb.Sheets(1).Name = ""Buttock Heights""" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "'Declare a range object for the header" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "Dim headerrng" & vbCrLf
    ' The title row spans every table column: NumberOfButtocks+NumberOf3DCurves data columns plus
    ' the two station columns. Example: 2 buttocks and one 3D curve give a merged A1:E1.
    script &= vbTab & vbTab & vbTab & vbTab & "Set headerrng = wb.Activesheet.Range(""A1"").Resize(1,NumberOfButtocks+NumberOf3DCurves+2)" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "headerrng.merge" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "headerrng.value = ""BUTTOCK HEIGHTS""" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "headerrng.HorizontalAlignment = -4108" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "headerrng.Font.Bold = True" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "Dim StaColumn1" & vbCrLf
    ' Both station columns cover row 2 down through the data: TotalPrintRows+2 rows starting at
    ' row 2 end at row TotalPrintRows+3, the last data row.
    script &= vbTab & vbTab & vbTab & vbTab & "Set StaColumn1 = wb.Activesheet.Range(""A2"").Resize(TotalPrintRows+2,1)" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "StaColumn1.Font.Bold = True " & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "StaColumn1.HorizontalAlignment = -4108         " & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "Dim StaColumn2" & vbCrLf
    ' ChrW(n+65) turns a zero-based column index into its letter, 65 being the code of A. The last
    ' column index is NumberOfButtocks+NumberOf3DCurves+1; with 2 buttocks and one 3D curve that
    ' is 4, giving ChrW(69) = E and the start cell E2. This holds only up to Z, which the
    ' column-count checks keep to.
    script &= vbTab & vbTab & vbTab & vbTab & "ColumnLetter = ChrW(NumberOfButtocks + NumberOf3DCurves + 1 + 65)" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "ColumnLetter = ColumnLetter&""2""" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "Set StaColumn2 = wb.Activesheet.Range(ColumnLetter).Resize(TotalPrintRows+2,1)" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "StaColumn2.Font.Bold = True" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "StaColumn2.HorizontalAlignment = -4108" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "Dim ButtockRow" & vbCrLf
    ' Row 2 takes the Buttock labels and row 3 takes the header row of ButtockPrint once the data
    ' is written at A3, so both are bolded here.
    script &= vbTab & vbTab & vbTab & vbTab & "Set ButtockRow = wb.Activesheet.Range(""B2"").Resize(2, NumberOfButtocks+NumberOf3DCurves+2)" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "ButtockRow.Font.Bold = True " & vbCrLf
    script &= "          " & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "Dim buttocklabelrng" & vbCrLf
    ' Row 2 carries the Buttock label over every data column, 3D columns included; the loop below
    ' relabels those.
    script &= vbTab & vbTab & vbTab & vbTab & "Set buttocklabelrng = wb.Activesheet.Range(""B2"").Resize(1,NumberOfButtocks+NumberOf3DCurves)" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "buttocklabelrng.value = ""Buttock""" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "buttocklabelrng.HorizontalAlignment = -4108" & vbCrLf
    ' For each 3D column, a named curve clears the label above it and centres its name in row 3,
    ' while an unnamed one gets the label 3D above the word Curve from the header. The column
    ' index is i + NumberOfButtocks; with 2 buttocks and i = 1 that gives ChrW(68) = D, the first
    ' 3D column.
    script &= vbTab & vbTab & vbTab & vbTab & "If NumberOf3DCurves Then " & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & "Dim buttocklabelrng2" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & "For i=1 To NumberOf3DCurves" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "If Rhino.Objectname(arr3DCurves(i-1)) <> Empty Then" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "ColumnLetter = ChrW(i + NumberOfButtocks + 65)" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "ColumnLetter = ColumnLetter&""2""" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "Set buttocklabelrng2 = wb.Activesheet.Range(ColumnLetter).Resize(1,1)" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "buttocklabelrng2.value = """"" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "'go down one row, and set the cell to center the text" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "ColumnLetter = ChrW(i + NumberOfButtocks + 65)" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "ColumnLetter = ColumnLetter&""3""" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "Set buttocklabelrng2 = wb.Activesheet.Range(ColumnLetter).Resize(1,1)" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "buttocklabelrng2.HorizontalAlignment = -4108" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "Else" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "ColumnLetter = ChrW(i + NumberOfButtocks + 65)" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "ColumnLetter = ColumnLetter&""2""" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "Set buttocklabelrng2 = wb.Activesheet.Range(ColumnLetter).Resize(1,1)" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "buttocklabelrng2.value = ""3D""" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "End If" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & "Next" & vbTab & vbTab & vbTab & vbTab & vbTab & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "End If" & vbCrLf
    script &= "          " & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "'border formatting" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "Dim UnderScorerng" & vbCrLf
    ' Row 3 is the header row of the data block; its border is styled apart from the rest of the
    ' table.
    script &= vbTab & vbTab & vbTab & vbTab & "Set UnderScorerng = wb.Activesheet.Range(""A3"").Resize(1,NumberOfButtocks+NumberOf3DCurves+2)" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "UnderScorerng.Borders(9).linestyle = -4119" & vbCrLf
    script &= "          " & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "Dim Totalrng" & vbCrLf
    ' Totalrng spans the whole buttock block, from the title in row 1 down to the last data row at
    ' TotalPrintRows+3 and across every column, and the four border settings below apply to that
    ' whole block.
    script &= vbTab & vbTab & vbTab & vbTab & "Set Totalrng = wb.Activesheet.Range(""A1"").Resize(TotalPrintRows+3,NumberOfButtocks+NumberOf3DCurves+2)" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "Totalrng.Borders(7).linestyle = 1" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "Totalrng.Borders(7).Weight = 4" & vbCrLf
    script &= "          " & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "Totalrng.Borders(8).linestyle = 1" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "Totalrng.Borders(8).Weight = 4" & vbCrLf
    script &= "          " & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "Totalrng.Borders(9).linestyle = 1" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "Totalrng.Borders(9).Weight = 4" & vbCrLf
    script &= "          " & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "Totalrng.Borders(10).linestyle = 1" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "Totalrng.Borders(10).Weight = 4" & vbCrLf
    script &= "          " & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "headerrng.Borders(9).linestyle = 1" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "headerrng.Borders(9).Weight = 4" & vbCrLf
    script &= "          " & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "StaColumn1.Borders(10).linestyle = -4119" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "StaColumn2.Borders(7).linestyle = -4119" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "'end of border formatting" & vbCrLf
    script &= "                      " & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "' Declare a range object to hold our data" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "Dim rng" & vbCrLf
    ' The target range starts at A3 with TotalPrintRows+1 rows and
    ' NumberOfButtocks+NumberOf3DCurves+2 columns, exactly the bounds of ButtockPrint, so the
    ' whole array is written in one assignment with its row 0 landing on row 3.
    script &= vbTab & vbTab & vbTab & vbTab & "Set rng = wb.Activesheet.Range(""A3"").Resize(TotalPrintRows+1,NumberOfButtocks+NumberOf3DCurves+2)" & vbCrLf
    script &= "    " & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "' Now assign them all in one shot..." & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "rng.value = ButtockPrint" & vbCrLf
    ' The three-decimal format also covers the header row, so the numeric buttock offsets in row 3
    ' show three decimals too; text cells are not affected.
    script &= vbTab & vbTab & vbTab & vbTab & "rng.NumberFormat = ""0.000""" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "'auto fits the two title rows of the buttock table" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "Dim autorng" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "Set autorng = wb.Activesheet.Range(""A2"").Resize(2,NumberOfButtocks+NumberOf3DCurves+2)" & vbCrLf
    ' Only the two title rows are measured, so column widths follow the labels and headers, not
    ' the data values.
    script &= vbTab & vbTab & vbTab & vbTab & "autorng.Columns.AutoFit" & vbCrLf
    script &= "          " & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "'Shade every other row" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "Startcol = ""A""" & vbCrLf
    ' Endcol is the last table column, found the same way as the station column letter. The loop
    ' shades rows 4, 6, 8 and so on up to TotalPrintRows+3, starting at the first data row.
    ' Example: 5 data rows occupy rows 4 to 8, and rows 4, 6 and 8 are shaded.
    script &= vbTab & vbTab & vbTab & vbTab & "Endcol = ChrW(NumberOfButtocks+ NumberOf3DCurves  + 1 + 65)" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "For i=4 To TotalPrintRows + 3 Step 2" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & "shaderange = Startcol & i &"":""&Endcol & i" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & "wb.ActiveSheet.Range(shaderange).Interior.ColorIndex = 15" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "Next" & vbCrLf
    script &= vbTab & vbTab & vbTab & "End If" & vbCrLf
    script &= vbTab & vbTab & "End If" & vbCrLf
    script &= vbTab & vbTab & "Dim extrarows" & vbCrLf
    ' Runs outside the buttock guard, on whichever sheet is active. The six inserts push
    ' everything down six rows, leaving rows 1 to 6 free for the overall title and the file, units
    ' and tolerance lines; the buttock title from row 1 moves to row 7.
    script &= vbTab & vbTab & "Set extrarows = wb.ActiveSheet.Range(""A1"")" & vbCrLf
    script &= vbTab & vbTab & "'add in the new rows on top" & vbCrLf
    script &= vbTab & vbTab & "extrarows.EntireRow.Insert" & vbCrLf
    script &= vbTab & vbTab & "extrarows.EntireRow.Insert" & vbCrLf
    script &= vbTab & vbTab & "extrarows.EntireRow.Insert" & vbCrLf
    script &= "    " & vbCrLf
    script &= vbTab & vbTab & "extrarows.EntireRow.Insert" & vbCrLf
    script &= vbTab & vbTab & "extrarows.EntireRow.Insert" & vbCrLf
    script &= vbTab & vbTab & "extrarows.EntireRow.Insert" & vbCrLf
    script &= "    " & vbCrLf
    script &= vbTab & vbTab & "'create the borders of the new rows" & vbCrLf
    script &= vbTab & vbTab & "Dim Newheaderrng" & vbCrLf
    ' The new title uses the buttock table's column count, so it matches the width of the table
    ' below.
    script &= vbTab & vbTab & "Set Newheaderrng = wb.Activesheet.Range(""A1"").Resize(1,NumberOfButtocks+NumberOf3DCurves+2)" & vbCrLf
    script &= vbTab & vbTab & "Newheaderrng.merge" & vbCrLf
    script &= vbTab & vbTab & "Newheaderrng.value = ""TABLE OF OFFSETS""" & vbCrLf
    script &= vbTab & vbTab & "Newheaderrng.HorizontalAlignment = -4108" & vbCrLf
    script &= vbTab & vbTab & "Newheaderrng.Font.Bold = True" & vbCrLf
    script &= vbTab & vbTab & "Newheaderrng.Borders(9).linestyle = 1" & vbCrLf
    script &= vbTab & vbTab & "Newheaderrng.Borders(9).Weight = 4" & vbCrLf
    script &= "  " & vbCrLf
    script &= vbTab & vbTab & "Dim Newborderrng" & vbCrLf
    ' The border block covers exactly the six inserted rows, framing the information area above
    ' the table.
    script &= vbTab & vbTab & "Set Newborderrng = wb.Activesheet.Range(""A1"").Resize(6,NumberOfButtocks+NumberOf3DCurves+2)" & vbCrLf
    script &= vbTab & vbTab & "Newborderrng.Borders(7).linestyle = 1" & vbCrLf
    script &= vbTab & vbTab & "Newborderrng.Borders(7).Weight = 4" & vbCrLf
    script &= vbTab & vbTab & "Newborderrng.Borders(8).linestyle = 1" & vbCrLf
    script &= vbTab & vbTab & "Newborderrng.Borders(8).Weight = 4" & vbCrLf
    script &= vbTab & vbTab & "Newborderrng.Borders(10).linestyle = 1" & vbCrLf
    script &= vbTab & vbTab & "Newborderrng.Borders(10).Weight = 4" & vbCrLf
    script &= "   " & vbCrLf
    script &= vbTab & vbTab & "'Prints the file name, units, and absolute tolerance for the buttock table" & vbCrLf
    script &= vbTab & vbTab & "Dim PrintfileNamerng" & vbCrLf
    ' Labels go in column A and their values in column D, on rows 3, 4 and 5 of the inserted
    ' block.
    script &= vbTab & vbTab & "Set PrintfileNamerng = wb.ActiveSheet.Range(""A3"")" & vbCrLf
    script &= vbTab & vbTab & "PrintfileNamerng.value = ""File Name:""" & vbCrLf
    script &= vbTab & vbTab & "PrintfileNamerng.Font.Bold = True" & vbCrLf
    script &= "    " & vbCrLf
    script &= vbTab & vbTab & "Dim PrintfileNamerng2" & vbCrLf
    script &= vbTab & vbTab & "Set PrintfileNamerng2 = wb.ActiveSheet.Range(""D3"")" & vbCrLf
    script &= vbTab & vbTab & "PrintfileNamerng2.value = Rhino.DocumentName ()" & vbCrLf
    script &= " " & vbCrLf
    script &= vbTab & vbTab & "Dim PrintUnitrng" & vbCrLf
    script &= vbTab & vbTab & "Set PrintUnitrng = wb.ActiveSheet.Range(""A4"")" & vbCrLf
    script &= vbTab & vbTab & "PrintUnitrng.value = ""Units:""" & vbCrLf
    script &= vbTab & vbTab & "PrintUnitrng.Font.Bold = True" & vbCrLf
    script &= "    " & vbCrLf
    script &= vbTab & vbTab & "Dim PrintUnitrng2" & vbCrLf
    script &= vbTab & vbTab & "Set PrintUnitrng2 = wb.ActiveSheet.Range(""D4"")" & vbCrLf
    ' The document name, unit system name and absolute tolerance are all read from Rhino at the
    ' moment they are written into the sheet.
    script &= vbTab & vbTab & "PrintUnitrng2.value = Rhino.UnitSystemName (True , False , False)" & vbCrLf
    script &= "    " & vbCrLf
    script &= vbTab & vbTab & "Dim PrintTolerancerng" & vbCrLf
    script &= vbTab & vbTab & "Set PrintTolerancerng = wb.ActiveSheet.Range(""A5"")" & vbCrLf
    script &= vbTab & vbTab & "PrintTolerancerng.value = ""Absolute Tolerance:""" & vbCrLf
    script &= vbTab & vbTab & "PrintTolerancerng.Font.Bold = True" & vbCrLf
    script &= "    " & vbCrLf
    script &= vbTab & vbTab & "Dim PrintTolerancerng2" & vbCrLf
    script &= vbTab & vbTab & "Set PrintTolerancerng2 = wb.ActiveSheet.Range(""D5"")" & vbCrLf
    script &= vbTab & vbTab & "PrintTolerancerng2.value = Rhino.UnitAbsoluteTolerance ()" & vbCrLf
    script &= vbTab & vbTab & "PrintTolerancerng2.HorizontalAlignment = -4131" & vbCrLf
    script &= "    " & vbCrLf
    ' The waterline sheet repeats the buttock sheet layout, using the waterline counts and
    ' TotalPrintRowsWL in place of the buttock ones.
    script &= vbTab & vbTab & "If NumberofWaterlines Or Numberof3DCurves Then " & vbCrLf
    script &= vbTab & vbTab & vbTab & "If TotalPrintRowsWL Then        " & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "'Switch to a new worksheet for the WL Half Breadths" & vbCrLf
    ' With fewer than two worksheets, one is added after the last, so Sheets(2) exists for the
    ' selection below.
    script &= vbTab & vbTab & vbTab & vbTab & "If wb.WorkSheets.count < 2 Then" & vbCrLf
    script &= vbTab & vbTab & "           set stockSheet = wb.Sheets.Add( , wb.WorkSheets(wb.WorkSheets.Count)) " & vbCrLf
    script &= vbTab & vbTab & "        End If" & vbCrLf
    ' Selecting sheet 2 makes it active, so every ActiveSheet call from here on, including the
    ' inserted rows and information lines after this block, goes to this sheet.
    script &= vbTab & vbTab & vbTab & vbTab & "wb.Sheets(2).Select  'i.e. ""Sheet2"" in English or ""Hoja2"" in Spanish" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "wb.Sheets(2).Name = ""WL Half-Breadths"" " & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "'Declare a range object for the header" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "Dim headerrng2" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "Set headerrng2 = wb.Activesheet.Range(""A1"").Resize(1,NumberOfWaterlines+ NumberOf3DCurves +2)" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "headerrng2.merge" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "headerrng2.value = ""WATERLINE HALF-BREADTHS""" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "headerrng2.HorizontalAlignment = -4108" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "headerrng2.Font.Bold = True" & vbCrLf
    script &= "          " & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "Dim StaColumn3" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "Set StaColumn3 = wb.Activesheet.Range(""A2"").Resize(TotalPrintRowsWL+2,1)" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "StaColumn3.Font.Bold = True" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "StaColumn3.HorizontalAlignment = -4108" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "Dim StaColumn4" & vbCrLf
    ' Same letter rule as on the buttock sheet: NumberOfWaterlines+NumberOf3DCurves+1 is the last
    ' column index, so 3 waterlines and no 3D curves give ChrW(69) = E.
    script &= vbTab & vbTab & vbTab & vbTab & "ColumnLetter = ChrW(NumberOfWaterlines+ NumberOf3DCurves  + 1 + 65)" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "ColumnLetter = ColumnLetter&""2""" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "Set StaColumn4 = wb.Activesheet.Range(ColumnLetter).Resize(TotalPrintRowsWL+2,1)" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "StaColumn4.Font.Bold = True" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "StaColumn4.HorizontalAlignment = -4108" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "Dim WLRow" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "Set WLRow = wb.Activesheet.Range(""B2"").Resize(2, NumberOfWaterlines+ NumberOf3DCurves +2)" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "WLRow.Font.Bold = True" & vbCrLf
    script &= " " & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "Dim wllabelrng" & vbCrLf
    ' Row 2 gets the Waterline label over every data column; 3D columns are then relabelled in the
    ' same way as on the buttock sheet.
    script &= vbTab & vbTab & vbTab & vbTab & "Set wllabelrng = wb.Activesheet.Range(""B2"").Resize(1,NumberOfWaterlines+Numberof3DCurves)" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "wllabelrng.value = ""Waterline""" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "wllabelrng.HorizontalAlignment = -4108 " & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "If NumberOf3DCurves Then" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & "Dim wllabelrng2" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & "For i=1 To NumberOf3DCurves" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "If Rhino.Objectname(arr3DCurves(i-1)) <> Empty Then" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "ColumnLetter = ChrW(i + NumberOfWaterlines + 65)" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "ColumnLetter = ColumnLetter&""2""" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "Set wllabelrng2 = wb.Activesheet.Range(ColumnLetter).Resize(1,1)" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "wllabelrng2.value = """"" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "'go down one row, and set the cell to center the text" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "ColumnLetter = ChrW(i + NumberOfWaterlines + 65)" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "ColumnLetter = ColumnLetter&""3""" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "Set wllabelrng2 = wb.Activesheet.Range(ColumnLetter).Resize(1,1)" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "wllabelrng2.HorizontalAlignment = -4108" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "Else" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "ColumnLetter = ChrW(i + NumberOfWaterlines + 65)" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "ColumnLetter = ColumnLetter&""2""" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "Set wllabelrng2 = wb.Activesheet.Range(ColumnLetter).Resize(1,1)" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "wllabelrng2.value = ""3D""" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "End If" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & "Next" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "End If" & vbCrLf
    script &= "           " & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "'border formatting" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "Dim UnderScorerng2" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "Set UnderScorerng2 = wb.Activesheet.Range(""A3"").Resize(1,NumberOfWaterlines+NumberOf3DCurves+2)" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "UnderScorerng2.Borders(9).linestyle = -4119" & vbCrLf
    script &= "          " & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "Dim Totalrng2" & vbCrLf
    ' Covers everything from the title row to the last waterline data row at TotalPrintRowsWL+3,
    ' across all waterline table columns.
    script &= vbTab & vbTab & vbTab & vbTab & "Set Totalrng2 = wb.Activesheet.Range(""A1"").Resize(TotalPrintRowsWL+3,NumberOfWaterlines+NumberOf3DCurves+2)" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "Totalrng2.Borders(7).linestyle = 1" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "Totalrng2.Borders(7).Weight = 4" & vbCrLf
    script &= "          " & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "Totalrng2.Borders(8).linestyle = 1" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "Totalrng2.Borders(8).Weight = 4" & vbCrLf
    script &= "          " & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "Totalrng2.Borders(9).linestyle = 1" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "Totalrng2.Borders(9).Weight = 4" & vbCrLf
    script &= "          " & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "Totalrng2.Borders(10).linestyle = 1" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "Totalrng2.Borders(10).Weight = 4" & vbCrLf
    script &= "          " & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "headerrng2.Borders(9).linestyle = 1" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "headerrng2.Borders(9).Weight = 4" & vbCrLf
    script &= "          " & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "StaColumn3.Borders(10).linestyle = -4119" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "StaColumn4.Borders(7).linestyle = -4119" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "'end of border formatting" & vbCrLf
    script &= "                       " & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "' Declare a range object to hold our data" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "Dim rng2" & vbCrLf
    ' Sized to the bounds of WaterlinePrint, so the array fills it exactly, with its header row
    ' landing on row 3.
    script &= vbTab & vbTab & vbTab & vbTab & "Set rng2 = wb.Activesheet.Range(""A3"").Resize(TotalPrintRowsWL+1,NumberOfWaterlines+ NumberOf3DCurves +2)" & vbCrLf
    script &= "    " & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "' Now assign them all in one shot..." & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "rng2.value = WaterlinePrint" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "rng2.NumberFormat = ""0.000""" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "'auto fits the two title rows of the waterline table" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "Dim autorng2" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "Set autorng2 = wb.Activesheet.Range(""A2"").Resize(2,NumberOfWaterlines+NumberOf3DCurves+2)" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "autorng2.Columns.AutoFit" & vbCrLf
    script &= "          " & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "'Shade every other row" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "Startcol = ""A""" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "Endcol = ChrW(NumberOfWaterlines+ NumberOf3DCurves  + 1 + 65)" & vbCrLf
    ' Shading follows the same row pattern as on the buttock sheet, ending at TotalPrintRowsWL+3.
    script &= vbTab & vbTab & vbTab & vbTab & "For i=4 To TotalPrintRowsWL + 3 Step 2" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & "shaderange = Startcol & i &"":""&Endcol & i" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & vbTab & "wb.ActiveSheet.Range(shaderange).Interior.ColorIndex = 15" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "Next" & vbCrLf
    script &= vbTab & vbTab & vbTab & "End If" & vbCrLf
    script &= vbTab & vbTab & "End If" & vbCrLf
    script &= vbTab & vbTab & "Dim extrarows2" & vbCrLf
    ' Runs outside the waterline guard and acts on the active sheet, which is sheet 2 only when
    ' the block above selected it.
    script &= vbTab & vbTab & "Set extrarows2 = wb.ActiveSheet.Range(""A1"")" & vbCrLf
    script &= vbTab & vbTab & "'add in the new rows on top" & vbCrLf
    script &= vbTab & vbTab & "extrarows2.EntireRow.Insert" & vbCrLf
    script &= vbTab & vbTab & "extrarows2.EntireRow.Insert" & vbCrLf
    script &= vbTab & vbTab & "extrarows2.EntireRow.Insert" & vbCrLf
    script &= "    " & vbCrLf
    script &= vbTab & vbTab & "extrarows2.EntireRow.Insert" & vbCrLf
    script &= vbTab & vbTab & "extrarows2.EntireRow.Insert" & vbCrLf
    script &= vbTab & vbTab & "extrarows2.EntireRow.Insert" & vbCrLf
    script &= "    " & vbCrLf
    script &= vbTab & vbTab & "'create the borders of the new rows" & vbCrLf
    script &= vbTab & vbTab & "Dim Newheaderrng2" & vbCrLf
    ' The title width uses the waterline column count, so it matches the waterline table.
    script &= vbTab & vbTab & "Set Newheaderrng2 = wb.Activesheet.Range(""A1"").Resize(1,NumberOfWaterlines+NumberOf3DCurves+2)" & vbCrLf
    script &= vbTab & vbTab & "Newheaderrng2.merge" & vbCrLf
    script &= vbTab & vbTab & "Newheaderrng2.value = ""TABLE OF OFFSETS""" & vbCrLf
    script &= vbTab & vbTab & "Newheaderrng2.HorizontalAlignment = -4108" & vbCrLf
    script &= vbTab & vbTab & "Newheaderrng2.Font.Bold = True" & vbCrLf
    script &= vbTab & vbTab & "Newheaderrng2.Borders(9).linestyle = 1" & vbCrLf
    script &= vbTab & vbTab & "Newheaderrng2.Borders(9).Weight = 4" & vbCrLf
    script &= "  " & vbCrLf
    script &= vbTab & vbTab & "Dim Newborderrng2" & vbCrLf
    script &= vbTab & vbTab & "Set Newborderrng2 = wb.Activesheet.Range(""A1"").Resize(6,NumberOfWaterlines+NumberOf3DCurves+2)" & vbCrLf
    script &= vbTab & vbTab & "Newborderrng2.Borders(7).linestyle = 1" & vbCrLf
    script &= vbTab & vbTab & "Newborderrng2.Borders(7).Weight = 4" & vbCrLf
    script &= vbTab & vbTab & "Newborderrng2.Borders(8).linestyle = 1" & vbCrLf
    script &= vbTab & vbTab & "Newborderrng2.Borders(8).Weight = 4" & vbCrLf
    script &= vbTab & vbTab & "Newborderrng2.Borders(10).linestyle = 1" & vbCrLf
    script &= vbTab & vbTab & "Newborderrng2.Borders(10).Weight = 4" & vbCrLf
    script &= "    " & vbCrLf
    script &= vbTab & vbTab & "'Prints the file name, units, and absolute tolerance for the waterline table" & vbCrLf
    script &= vbTab & vbTab & "Dim PrintfileNamerng3" & vbCrLf
    script &= vbTab & vbTab & "Set PrintfileNamerng3 = wb.ActiveSheet.Range(""A3"")" & vbCrLf
    script &= vbTab & vbTab & "PrintfileNamerng3.value = ""File Name:""" & vbCrLf
    script &= vbTab & vbTab & "PrintfileNamerng3.Font.Bold = True" & vbCrLf
    script &= "    " & vbCrLf
    script &= vbTab & vbTab & "Dim PrintfileNamerng4" & vbCrLf
    script &= vbTab & vbTab & "Set PrintfileNamerng4 = wb.ActiveSheet.Range(""D3"")" & vbCrLf
    script &= vbTab & vbTab & "PrintfileNamerng4.value = Rhino.DocumentName ()" & vbCrLf
    script &= " " & vbCrLf
    script &= vbTab & vbTab & "Dim PrintUnitrng3" & vbCrLf
    script &= vbTab & vbTab & "Set PrintUnitrng3 = wb.ActiveSheet.Range(""A4"")" & vbCrLf
    script &= vbTab & vbTab & "PrintUnitrng3.value = ""Units:""" & vbCrLf
    script &= vbTab & vbTab & "PrintUnitrng3.Font.Bold = True" & vbCrLf
    script &= "    " & vbCrLf
    script &= vbTab & vbTab & "Dim PrintUnitrng4" & vbCrLf
    script &= vbTab & vbTab & "Set PrintUnitrng4 = wb.ActiveSheet.Range(""D4"")" & vbCrLf
    script &= vbTab & vbTab & "PrintUnitrng4.value = Rhino.UnitSystemName (True , False , False)" & vbCrLf
    script &= "    " & vbCrLf
    script &= vbTab & vbTab & "Dim PrintTolerancerng3" & vbCrLf
    script &= vbTab & vbTab & "Set PrintTolerancerng3 = wb.ActiveSheet.Range(""A5"")" & vbCrLf
    script &= vbTab & vbTab & "PrintTolerancerng3.value = ""Absolute Tolerance:""" & vbCrLf
    script &= vbTab & vbTab & "PrintTolerancerng3.Font.Bold = True" & vbCrLf
    script &= "    " & vbCrLf
    script &= vbTab & vbTab & "Dim PrintTolerancerng4" & vbCrLf
    script &= vbTab & vbTab & "Set PrintTolerancerng4 = wb.ActiveSheet.Range(""D5"")" & vbCrLf
    script &= vbTab & vbTab & "PrintTolerancerng4.value = Rhino.UnitAbsoluteTolerance ()" & vbCrLf
    script &= vbTab & vbTab & "PrintTolerancerng4.HorizontalAlignment = -4131" & vbCrLf
    script &= vbTab & vbTab & "'Delete any empty worksheets" & vbCrLf
    script &= vbTab & vbTab & "Dim sh " & vbCrLf
    ' A worksheet is deleted when CountA over all its cells finds no non-empty cell. DisplayAlerts
    ' is turned off just around the delete so Excel does not ask for confirmation, then turned
    ' back on.
    script &= vbTab & vbTab & "For Each sh In wb.Worksheets" & vbCrLf
    script &= vbTab & vbTab & vbTab & "If App.WorksheetFunction.CountA(sh.Cells) = 0 Then" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "App.DisplayAlerts = False" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "sh.Delete" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbTab & "App.DisplayAlerts = True" & vbCrLf
    script &= vbTab & vbTab & vbTab & "End If" & vbCrLf
    script &= vbTab & vbTab & "Next" & vbCrLf
    script &= "    " & vbCrLf
    script &= vbTab & vbTab & "'Give the user control of Excel" & vbCrLf
    ' UserControl hands Excel over to the user, so it stays open with the workbook after the
    ' script ends.
    script &= vbTab & vbTab & "app.UserControl = True " & vbCrLf
    script &= " " & vbCrLf
    ' Err still holds the last error raised after the plug-in lookup, because Resume Next skipped
    ' it. The exit leaves successful False, so the caller's "Error Encountered" box follows this one.
    script &= vbTab & vbTab & "If Err <> 0 Then " & vbCrLf
    ' Err's default property is its number, so the box shows the error code rather than a
    ' description.
    script &= vbTab & vbTab & vbTab & "Rhino.Messagebox Err,,""Orca3D Offset Table""" & vbCrLf
    script &= vbTab & vbTab & vbTab & "Exit Sub" & vbCrLf
    script &= vbTab & vbTab & "End If" & vbCrLf
    script &= vbTab & vbTab & vbTab & vbCrLf
    script &= vbTab & vbTab & vbCrLf
    script &= vbTab & vbTab & vbCrLf
    script &= vbTab & vbTab & vbCrLf
    ' Reached only when Err is clear; setting the flag keeps the caller silent, so the completion
    ' box is the last message.
    script &= vbTab & vbTab & "successful = True" & vbCrLf
    script &= vbTab & vbTab & "Rhino.Messagebox ""Offset Table Complete"",,""Orca3D Offset Table""" & vbCrLf
    script &= vbTab & vbTab & vbCrLf
    ' This Else belongs to the IsArray test on arrCurves and covers runs where no curve array was
    ' produced.
    script &= vbTab & "Else" & vbCrLf
    script &= vbTab & vbTab & vbCrLf
    ' successful is set True so only this warning appears, not the caller's generic error box as
    ' well.
    script &= vbTab & vbTab & "successful = True" & vbCrLf
    script &= vbTab & vbTab & "Rhino.MessageBox ""No section curves found"", 48, ""Offset Table Error""" & vbCrLf
    script &= vbTab & vbCrLf
    script &= vbTab & "End If" & vbCrLf
    script &= "End Sub" & vbCrLf
    ' Closes the parenthesis opened after RunScript at the start of the text.
    script &= ")"
    ' Sends the finished text to Rhino as command input; everything above only assembled strings,
    ' so no geometry or Excel work happens until this call.
    RhUtil.RhinoApp().RunScript(script, 0)
    ' Returned on every run, because the script reports its own outcome through message boxes and
    ' nothing from it comes back to this method.
    Return IRhinoCommand.result.success
  End Function
End Class
