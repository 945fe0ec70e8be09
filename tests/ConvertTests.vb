Imports System.Drawing
Imports System.Xml.Linq
Imports RenneVan
Imports VectorDraw.Geometry
Imports VectorDraw.Professional.vdCollections
Imports VectorDraw.Professional.vdFigures
Imports VectorDraw.Professional.vdObjects

'Job 9: converting an older project (ProcessType 3), as the parent program starts it, and the rules it rests on.
Public Class ConvertTests

    ''' <summary>
    ''' Field separator for the parts of every TEXTBOX url; the checks further down split urls on
    ''' the same ChrW(127).
    ''' </summary>
    Private Shared ReadOnly D As String = ChrW(127)

    ''' <summary>
    ''' An older project: each category a page (PAPER_ and PAPERWORKRECT_ rects on its paper layer, 8.5 x 11
    ''' at 0,0, as older projects have it) with a rect on its general layer; the floor plan also a second page at
    ''' 10,0 with a text box group (and one without its rects), a wall and a background image (width x 2/3 width pixels) on the first page
    ''' and an appliance in the gap between the pages; the property objects on layer PROPERTIES.
    ''' </summary>
    Private Shared Function WriteOldProject(ByVal folder As String, Optional ByVal image_width As Integer = 300, Optional ByVal invoice_page As Boolean = True) As String
        ' The background picture is width by width*2\3 pixels with integer division: the default
        ' 300 gives 300 x 200, which at TileSize=100 matches the "Rows/cols: 2, 3" the first test
        ' expects.
        Dim image_path As String = Path.Combine(folder, "back.png")
        Using picture As New Bitmap(image_width, image_width * 2 \ 3), painter As Graphics = Graphics.FromImage(picture)
            painter.Clear(Color.SteelBlue)
            picture.Save(image_path, Imaging.ImageFormat.Png)
        End Using
        ' Loop index i also ends each paper label, so the six categories give PAPER_0 to PAPER_5
        ' and PAPERWORKRECT_0 to PAPERWORKRECT_5.
        Dim entities As New XElement("entities")
        Dim categories() As String = {"FLOORPLAN", "DOCUMENT", "INVOICE", "ESTIMATE", "INVENTORY", "LABEL"}
        For i As Integer = 0 To 5
            ' With invoice_page False the INVOICE category gets no paper rects, which is the
            ' project the no-pages test converts.
            If categories(i) <> "INVOICE" OrElse invoice_page Then
                entities.Add(Rect(categories(i) & "_PAPER", 0, 0, 8.5, 11, "PAPER_" & i), Rect(categories(i) & "_PAPER", 0.5, 0.5, 7.5, 10, "PAPERWORKRECT_" & i))
            End If
            ' Every category also gets a rect at 2,2 on its own layer and a properties rect at
            ' -10,-10 labelled category & "PROPERTIES", carrying the paper settings (Generic
            ' Letter, 8.5 x 11).
            entities.Add(Rect(categories(i), 2, 2, 3, 2), Rect("PROPERTIES", -10, -10, 1, 1, categories(i) & "PROPERTIES", "", "PAPERNAME:string:Generic Letter;PAPERWIDTH:double:8.5;PAPERHEIGHT:double:11;PAPERORIENTATION:int:1;LEFTMARGIN:double:0.5;TOPMARGIN:double:0.25"))
        Next
        ' The second floor plan page at x 10 is labelled PAPER_9 and has no PAPERWORKRECT_; the
        ' appliance at x 8.7 sits between the first page's right edge at 8.5 and that page, and
        ' the text boxes at x 11 lie on it. The "Two lines" primary, secondary, boundary and
        ' background share ids P1, S1, G1 and B1, while "Alone" has no rects. The version
        ' properties hold FILEVERSION 1.2 and the inventory strings, and the owner and lock names
        ' are added as empty ";NAME:string:" entries.
        entities.Add(Rect("FLOORPLAN_PAPER", 10, 0, 8.5, 11, "PAPER_9"), Rect("APPLIANCES", 8.7, 3, 0.5, 0.5),
                     <vdLine layer="WALLS" startx="1" starty="2" endx="7" endy="2"/>,
                     <vdImage layer="FLOORPLAN_BACKGROUNDIMAGE" label="BACKGROUNDIMAGE_1_2_3" url="/plans/plan.pdf,0,0,1,0,2,150" x="1" y="5" width="6" image=<%= image_path %>/>,
                     <vdText layer="FLOORPLAN" x="11" y="5" height="0.2" text="Two" url=<%= String.Join(D, "TEXTBOX PRIMARY", "B1", "0", "Two lines", "Two lines", "S1", "G1", "P1", "", "", "", "", "", "") %>/>,
                     <vdText layer="FLOORPLAN" x="11" y="4.7" height="0.2" text="lines" url=<%= String.Join(D, "TEXTBOX SECONDARY", "P1", "S1") %>/>,
                     <vdText layer="FLOORPLAN" x="11" y="3" height="0.2" text="Alone" url=<%= String.Join(D, "TEXTBOX PRIMARY", "B2", "0", "Alone", "Alone", "", "G2", "P2", "", "", "", "", "", "") %>/>,
                     Rect("FLOORPLAN", 10.9, 4.5, 2, 1, "", String.Join(D, "TEXTBOX BOUNDRY", "P1", "G1", "B1")),
                     Rect("FLOORPLAN", 10.9, 4.5, 2, 1, "", String.Join(D, "TEXTBOX BACKGROUND", "P1", "B1", "0", "G1")),
                     Rect("PROPERTIES", -10, -10, 1, 1, "PROJECTINFOPROPERTIES", "", "MEASUREMENTSCALE:int:0;SCALERATIO:point:1 48 0"),
                     Rect("PROPERTIES", -10, -10, 1, 1, "VERSIONINFOPROPERTIES", "", "FILEVERSION:double:1.2;DESIGNPLATFORM:int:0;EDITLOCKLEVEL:int:0;PRINTLOCKLEVEL:int:0;" &
                          "EXPORTLOCKLEVEL:int:0;FLAGBITS:int:0;EXTRALONG1:int:0;EXTRALONG2:int:0;EXTRADOUBLE1:double:0;EXTRADOUBLE2:double:0;INVENTORYINDEXSTRING:string:1,2,3;" &
                          "INVENTORYQUANTITYSTRING:string:4,5,6" & String.Concat(("OWNERNAME OWNERCOMPANY OWNERADDRESS1 OWNERADDRESS2 OWNERADDRESS3 OWNERADDRESS4 OWNERPHONE OWNEREMAIL " &
                          "OWNERWEB OWNERNOTE CREATENAME CREATETIME CREATEDATE MODIFYNAMES MODIFYTIMES MODIFYDATES EDITLOCKPASSWORD PRINTLOCKPASSWORD EXPORTLOCKPASSWORD " &
                          "OWNERINFOPASSWORD EXTRASTRING1 EXTRASTRING2").Split(" "c).Select(Function(n) ";" & n & ":string:"))))
        ' The project is saved as V4 XML with only the entities element; the conversion reads it
        ' from this path.
        Dim project_path As String = Path.Combine(folder, "old.vdml")
        Dim project As New XElement("vdDocument", New XAttribute("format", "V4"), New XAttribute("activeLayer", "0"), entities)
        project.Save(project_path)
        Return project_path
    End Function

    'A rect with XProperties written "name:type:value;...".
    Private Shared Function Rect(ByVal layer As String, ByVal x As Double, ByVal y As Double, ByVal width As Double, ByVal height As Double, Optional ByVal label As String = "", Optional ByVal url As String = "", Optional ByVal props As String = "") As XElement
        ' Empty label and url still become attributes holding empty strings, so the CStr(e.@label)
        ' checks further down never meet a missing attribute.
        Dim element As XElement = <vdRect layer=<%= layer %> label=<%= label %> url=<%= url %> x=<%= x %> y=<%= y %> width=<%= width %> height=<%= height %>/>
        ' RemoveEmptyEntries drops the empty piece after a trailing ';'. Each entry is split on
        ' ':' into name, type and value, and only the third piece is kept as the value, so a value
        ' must hold no colon.
        For Each prop As String In props.Split({";"c}, StringSplitOptions.RemoveEmptyEntries)
            element.Add(<xprop name=<%= prop.Split(":"c)(0) %> type=<%= prop.Split(":"c)(1) %>><%= prop.Split(":"c)(2) %></xprop>)
        Next
        Return element
    End Function

    'Runs the conversion of the project with the steps; the run's files are converted.vdml, data.txt and convert.log.
    Private Shared Function RunConversion(ByVal run As HostRun, ByVal project_path As String, ByVal steps As String, ParamArray extra() As String) As HostRun
        ' The extra settings are appended after the defaults, so a test's TileSize=25 comes after
        ' TileSize=100 in the argument list.
        Return run.Run(steps, {"ProcessType=3", "ProjectPath=" & project_path, "ReturnConvertedFilePath=" & Path.Combine(run.Folder, "converted.vdml"),
                               "ReturnDataFilePath=" & Path.Combine(run.Folder, "data.txt"), "LogFilePath=" & Path.Combine(run.Folder, "convert.log"), "TileSize=100"}.Concat(extra).ToArray)
    End Function

    <Fact>
    Public Sub ConvertsEveryCategoryPageWithTilesDataFileAndLog()
        Dim run As New HostRun
        ' The four controls are logged only when LabelProgress.Text reaches "Converting LABEL",
        ' the last category in the loop above.
        RunConversion(run, WriteOldProject(run.Folder), "log LabelProgress.Text|log ProgressBarProgress.Value|log ProgressBarProgress.Properties.Maximum|log PanelProgress.Visible", "TestStepsAt=LabelProgress.Text~Converting LABEL")
        Assert.Contains("[Sub Startup]" & vbLf & "Start=1" & vbLf & "Completed=1", run.Results.Replace(vbCr, ""))
        Assert.Contains("LabelProgress.Text=Converting LABEL page 1 of 1" & vbLf & "ProgressBarProgress.Value=16" & vbLf & "ProgressBarProgress.Properties.Maximum=16" & vbLf & "PanelProgress.Visible=True", run.Log.Replace(vbCr, ""))
        ' A successful run writes Result:0 with an empty ResultMsg at the head of the data file.
        Assert.StartsWith("Result:0" & vbCrLf & "ResultMsg:" & vbCrLf & "Files:", File.ReadAllText(Path.Combine(run.Folder, "data.txt")))
        'The floor plan's first page at 0,0: its tiles, and its entities left in place on its layers.
        Dim page_id As String = Path.GetFileName(Directory.GetDirectories(run.TilesPath).Single)
        ' Six files, the 2 rows times 3 columns of the 300 x 200 picture at TileSize=100.
        Assert.Equal(6, Directory.GetFiles(Path.Combine(run.TilesPath, page_id, "Editing")).Length)
        Assert.Equal(6, Directory.GetFiles(Path.Combine(run.TilesPath, page_id, "Final")).Length)
        Assert.True(File.Exists(Path.Combine(run.TilesPath, page_id, page_id & "_Tiles.dat")))
        Dim converted As XElement = XElement.Load(Path.Combine(run.Folder, "converted.vdml"))
        Dim entities As List(Of XElement) = converted.Element("entities").Elements.ToList
        Dim wall As XElement = entities.Single(Function(e) e.Name = "vdLine")
        ' The wall keeps its coordinates but moves to the WALLS layer suffixed with the page id.
        Assert.Equal("1 2 WALLS_" & page_id, wall.@startx & " " & wall.@starty & " " & wall.@layer)
        Dim appliance As XElement = entities.Single(Function(e) e.@layer.StartsWith("APPLIANCES"))
        Assert.Equal("APPLIANCES_" & page_id, appliance.@layer)
        ' The appliance in the gap between pages is given to the first page's layer and keeps its
        ' x of 8.7.
        Assert.Equal(8.7, CDbl(appliance.Attribute("x")), 6)
        ' The background image entity is removed once it has been tiled.
        Assert.Empty(entities.Where(Function(e) e.Name = "vdImage"))
        'One new page per paper rect at 0,0; the old layers gone; version 1.3 with the inventory strings in sections.
        Dim papers As List(Of XElement) = entities.Where(Function(e) CStr(e.@label).StartsWith("PAPER_")).ToList
        ' Seven pages: one for each of the six categories plus the floor plan's second page.
        Assert.Equal(7, papers.Count)
        ' Every new page is placed at 0,0, and the old paper name "Generic Letter" becomes
        ' "Letter".
        Assert.All(papers, Sub(p) Assert.Equal("0 0 8.5 11 Letter", p.@x & " " & p.@y & " " & p.@width & " " & p.@height & " " & p.<xprop>.Single(Function(x) x.@name = "PaperName").Value))
        Dim layers As List(Of String) = converted.<layers>.<layer>.Select(Function(l) l.@name).ToList
        Assert.Empty(layers.Intersect({"FLOORPLAN", "FLOORPLAN_PAPER", "WALLS", "APPLIANCES", "DOCUMENT", "DOCUMENT_PAPER", "LABEL", "LABEL_PAPER"}))
        Assert.Contains("FLOORPLAN_PAPER_" & page_id, layers)
        'Each new page's PAPER_ and PAPERWORKRECT_ rects on that page's paper layer, also where the old page lay at 0,0.
        Dim paper_rects As List(Of XElement) = entities.Where(Function(e) CStr(e.@label).StartsWith("PAPER")).ToList
        ' Fourteen is 7 pages times a PAPER_ and a PAPERWORKRECT_ rect each, so the second page,
        ' which had no work rect, gains one.
        Assert.Equal(14, paper_rects.Count)
        ' The last "_" segment of each label is the page id, and the rect's layer must be a paper
        ' layer ending in that id.
        Assert.All(paper_rects, Sub(p) Assert.Contains(p.@layer, layers.Where(Function(l) l.EndsWith("_PAPER_" & p.@label.Split("_"c).Last))))
        Dim version As XElement = entities.Single(Function(e) e.@label = "VERSIONINFOPROPERTIES")
        ' The version goes from 1.2 to 1.3, and the old inventory strings 1,2,3 and 4,5,6 move
        ' into section 1 with a section count of 1.
        Assert.Equal("1.3|1|1,2,3|4,5,6", String.Join("|", {"FILEVERSION", "ADDITIONALINVENTORYINDEXESSECTIONCOUNT", "ADDITIONALINVENTORYINDEXESSECTION_1", "ADDITIONALINVENTORYQTYSECTION_1"}.Select(Function(n) version.<xprop>.Single(Function(x) x.@name = n).Value)))
        Assert.Empty(version.<xprop>.Where(Function(x) x.@name = "INVENTORYINDEXSTRING"))
        'The text box group on the second page, with new ids linked to each other.
        Dim urls As List(Of String()) = entities.Where(Function(e) CStr(e.@url).StartsWith("TEXTBOX")).Select(Function(e) e.@url.Split(ChrW(127))).ToList
        ' Primary url fields by index: 1 is its B id, 5 the secondary ids, 6 the G id, 7 the P id.
        Dim primary() As String = urls.Single(Function(u) u(0) = "TEXTBOX PRIMARY" AndAlso u(3) = "Two lines")
        ' The secondary's url is rebuilt as the primary's new P id followed by its S id, and the
        ' boundary as P, G and B.
        Assert.Equal({"TEXTBOX SECONDARY", primary(7), primary(5)}, urls.Single(Function(u) u(0) = "TEXTBOX SECONDARY"))
        Assert.Equal({"TEXTBOX BOUNDRY", primary(7), primary(6), primary(1)}, urls.Single(Function(u) u(0) = "TEXTBOX BOUNDRY"))
        ' The old P1 no longer appears among the primary's fields.
        Assert.DoesNotContain("P1", primary)
        'A text box without its boundary and background rects keeps its ids.
        Assert.Equal("P2", urls.Single(Function(u) u.Contains("Alone"))(7))
        Dim log As String = File.ReadAllText(Path.Combine(run.Folder, "convert.log"))
        For Each line As String In {"Project conversion started", "      - Version: 1.2", "      - Category Begin: 6", "            - Pass #3 Entities found: 1", "            - Background image found",
                                    "                       - Rows/cols: 2, 3", "ConvertMultiLineTextboxes", "Save project: " & Path.Combine(run.Folder, "converted.vdml"), "      - Result: True", "Return value: 0"}
            Assert.Contains(line, log)
        Next
    End Sub

    <Fact>
    Public Sub ACategoryWithoutPagesStopsTheConversion()
        Dim run As New HostRun
        ' Dropping the INVOICE paper rects leaves that category pageless, which ends the run with
        ' Result:-1 and no converted file.
        RunConversion(run, WriteOldProject(run.Folder, invoice_page:=False), "")
        Assert.Contains("[Sub Startup]" & vbLf & "Start=1" & vbLf & "Completed=1", run.Results.Replace(vbCr, ""))
        Assert.StartsWith("Result:-1" & vbCrLf & "ResultMsg:No pages were found in the project." & vbCrLf, File.ReadAllText(Path.Combine(run.Folder, "data.txt")))
        Assert.Contains("      - Error:No pages were found in the project.", File.ReadAllText(Path.Combine(run.Folder, "convert.log")))
        Assert.False(File.Exists(Path.Combine(run.Folder, "converted.vdml")))
    End Sub

    <Fact>
    Public Sub EscWhileTheTilesAreMadeCancelsThem()
        Dim run As New HostRun
        ' A 3000 x 2000 picture at TileSize=25 needs 80 rows by 120 columns of tiles, long enough
        ' for the Escape sent once the label shows "Rebuilding" to land while tiling.
        RunConversion(run, WriteOldProject(run.Folder, 3000), "key VDMain.BaseControl Escape", "TestStepsAt=LabelProgress.Text~Rebuilding", "TileSize=25")
        ' Cancelling still returns Result:0, with the cancel message in ResultMsg.
        Assert.StartsWith("Result:0" & vbCrLf & "ResultMsg:The process was cancelled." & vbCrLf, File.ReadAllText(Path.Combine(run.Folder, "data.txt")))
        Assert.Contains("                         - Clear tile folders: ERROR", File.ReadAllText(Path.Combine(run.Folder, "convert.log")))
        ' The page folder is still created, but its Editing tiles are cleared.
        Assert.Empty(Directory.GetFiles(Path.Combine(Directory.GetDirectories(run.TilesPath).Single, "Editing")))
        Assert.Contains("Completed=1", run.Results)
    End Sub

    'Pages A (0,0)-(10,10) and B (12,0)-(22,10) in a drawing spanning (-3,-2)-(22,15); a page alone that fills the drawing.
    <Fact>
    Public Sub EmptyAreasReachToTheNeighbourPageOrTheDrawingsEdge()
        ' The page arrays are used from index 1, so index 0 stays Nothing in every call.
        Dim pages() As Box = {Nothing, New Box(New gPoint(0, 0), New gPoint(10, 10)), New Box(New gPoint(12, 0), New gPoint(22, 10))}
        Dim drawing As New Box(New gPoint(-3, -2), New gPoint(22, 15))
        Dim text As Func(Of Box(), String) = Function(areas) String.Join(" ", areas.Skip(1).Select(Function(b) $"({b.Left},{b.Bottom})-({b.Right},{b.Top})"))
        ' Page A's areas reach left to the drawing edge at -3, right to page B at 12, and up to 15
        ' and down to -2 over the width from -3 to 12.
        Assert.Equal("(-3,0)-(0,10) (10,0)-(12,10) (-3,10)-(12,15) (-3,-2)-(12,0)", text(ConvertProjectModule.GetEmptySpaceAreaForPage(drawing, pages, 1)))
        ' Page B's areas begin at page A's right edge at 10 and end at the drawing's right edge,
        ' which coincides with its own, so it has no strip on its right.
        Assert.Equal("(10,0)-(12,10) (10,10)-(22,15) (10,-2)-(22,0)", text(ConvertProjectModule.GetEmptySpaceAreaForPage(drawing, pages, 2)))
        ' A page that fills the drawing leaves no empty area, and only the unused index 0 remains.
        Assert.Equal(0, ConvertProjectModule.GetEmptySpaceAreaForPage(New Box(pages(1)), {Nothing, pages(1)}, 1).GetUpperBound(0))
    End Sub

    <Fact>
    Public Sub TextBoxIdsAreRenewedAndLinked()
        Dim primary As New vdText With {.URL = String.Join(D, "TEXTBOX PRIMARY", "B1", "0", "a b c", "a b c", "S1,S2", "G1", "P1", "", "", "", "", "", "")}
        Dim boundary As New vdRect(Nothing, New gPoint(), 1, 1, 0) With {.URL = String.Join(D, "TEXTBOX BOUNDRY", "P1", "G1", "B1")}
        Dim background As New vdRect(Nothing, New gPoint(), 1, 1, 0) With {.URL = String.Join(D, "TEXTBOX BACKGROUND", "P1", "B1", "50", "G1")}
        Dim secondaries() As vdText = {Nothing, New vdText With {.URL = "TEXTBOX SECONDARY"}, New vdText With {.URL = "TEXTBOX SECONDARY"}}
        ' The expected ids read as the counter from 10 onward in hexadecimal: P gets A, B gets B,
        ' G gets C and the two secondaries D and E.
        ConvertProjectModule.GLB_UniqueID = 9
        ConvertProjectModule.UpdateTextBoxObjectIds(primary, boundary, background, secondaries)
        ' The fields that are not ids ("0" and the text) are left as they were.
        Assert.Equal(String.Join(D, "TEXTBOX PRIMARY", "B", "0", "a b c", "a b c", "D,E", "C", "A", "", "", "", "", "", ""), primary.URL)
        Assert.Equal(String.Join(D, "TEXTBOX BOUNDRY", "A", "C", "B"), boundary.URL)
        ' The background keeps its third field, "50", and takes the new P, B and G ids.
        Assert.Equal(String.Join(D, "TEXTBOX BACKGROUND", "A", "B", "50", "C"), background.URL)
        ' Secondaries start at index 1, and each gets the new P id and its own new S id, so the
        ' second one gets E.
        Assert.Equal(String.Join(D, "TEXTBOX SECONDARY", "A", "E"), secondaries(2).URL)
        ConvertProjectModule.UpdateTextBoxObjectIds(primary, boundary, background, {Nothing})
        ' A second call continues the counter: P becomes F (15), B becomes 10 (16) and G becomes
        ' 11 (17), and with no secondaries the S field is left empty.
        Assert.Equal(String.Join(D, "TEXTBOX PRIMARY", "10", "0", "a b c", "a b c", "", "11", "F"), String.Join(D, primary.URL.Split(ChrW(127)).Take(8)))
    End Sub

    'Pass 1 records the handles of a page's entities; later passes drop those and record their own.
    <Fact>
    Public Sub HandleArraysRecordAndFilterTheSelection()
        Dim doc As New vdDocument
        Dim figures() As vdRect = Enumerable.Range(0, 3).Select(Function(i) New vdRect(doc, New gPoint(i, 0), 1, 1, 0)).ToArray
        Array.ForEach(figures, Sub(f) doc.ActiveLayOut.Entities.AddItem(f))
        Dim ids() As String = figures.Select(Function(f) f.Handle.ToString).ToArray
        Dim selection As New vdSelection
        selection.Add(figures(0))
        selection.Add(figures(2))
        Dim recorded(0) As String
        ' Calling twice with these flags adds no duplicates, and the array keeps its unused index
        ' 0.
        Module1.AddSelectionSetHandlesToArray(selection, recorded, True, False)
        Module1.AddSelectionSetHandlesToArray(selection, recorded, True, False)
        Assert.Equal({Nothing, ids(0), ids(2)}, recorded)
        ' With the last flag True the handles are added again without a duplicate check, growing
        ' the array from 3 to 5 entries.
        Module1.AddSelectionSetHandlesToArray(selection, recorded, True, True)
        Assert.Equal(5, recorded.Length)
        selection.Add(figures(1))
        ' Every selected item whose handle is in the array is removed, leaving only figures(1),
        ' which was never recorded.
        Module1.RemoveSelectionSetItemsUsingHandleArray(selection, recorded)
        Assert.Same(figures(1), selection.Item(0))
        Assert.Equal(1, selection.Count)
        ' With the first flag False the array is restarted and holds only the current selection's
        ' handles.
        Module1.AddSelectionSetHandlesToArray(selection, recorded, False, False)
        Assert.Equal({Nothing, ids(1)}, recorded)
    End Sub

End Class
