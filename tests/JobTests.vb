Imports System.Drawing
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit

' The tests share the UI and the ITUNES_LIBRARY variable, so they run one after another.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Each job run through the real form, on a library the test writes, with the iTunes stand-in.
''' </summary>
Public Class JobTests
    Implements IDisposable

    ''' <summary>
    ''' This is a random subfolder of the temp folder, one for each test instance, and Dispose
    ''' deletes it with everything in it.
    ''' </summary>
    Private ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    ''' <summary>The text of every box that opened, in order; the closer shuts each.</summary>
    Private ReadOnly Boxes As New List(Of String)
    ''' <summary>The button the closer clicks in a box that asks.</summary>
    Private Answer As String = "No"
    ''' <summary>
    ''' A Windows Forms timer ticks on the UI thread only while messages are pumped. That happens in
    ''' DoEvents or in a modal box's own loop, which is how it reaches boxes that block the test.
    ''' </summary>
    Private WithEvents Closer As New Timer With {.Interval = 50}
    Private Form As Main

    Public Sub New()
        Directory.CreateDirectory(Folder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Answer = "No"
        If Form IsNot Nothing AndAlso Not Form.IsDisposed Then Form.Close()
        Closer.Stop()
        If Form IsNot Nothing Then Form.Dispose()
        Directory.Delete(Folder, True)
    End Sub

    <Fact>
    Public Sub Start_TreeHoldsTheLibrarysPlaylistsAndSelectsTheCurrentOne()
        ' The expected tree shows folders with image 0 and playlists with image 1, and it has no
        ' node for Podcasts (id 9) or for the CD's Disc. P2 is selected because the library's
        ' current attribute is 7, P2's id.
        Save(TreeLibrary())
        Open()

        ' X sits four levels deep, below G1, which has a later sibling folder with children.
        Assert.Equal("Library:1 Mix:1 T:0(F1:0(G1:0(X:1)) F2:0(P2:1))", Describe(Tree.Nodes))
        Assert.Equal("P2", Tree.SelectedNode.Text)
    End Sub

    <Fact>
    Public Sub Select_APlaylistCountsItsTracks_AFolderTogglesAndDisablesStart()
        Save(TreeLibrary())
        Open()

        ' Selecting a folder expands it, shows "?" tracks and disables Start. Selecting X, which
        ' has two items, shows 2 and enables it. Selecting F1 again collapses it.
        Tree.SelectedNode = Node("F1")
        Assert.True(Node("F1").IsExpanded)
        Assert.Equal("- / ? tracks", Status("ToolStripStatusLabel_TrackCountInfo"))
        Assert.False(Button.Enabled)

        Tree.SelectedNode = Node("X")
        Assert.Equal("- / 2 tracks", Status("ToolStripStatusLabel_TrackCountInfo"))
        Assert.True(Button.Enabled)

        Tree.SelectedNode = Node("F1")
        Assert.False(Node("F1").IsExpanded)
    End Sub

    <Fact>
    Public Sub Run_AddsTheFirstImageInOrder_CountsDeadAndMissingTracks()
        ' Each image has its own width (8, 9, 10…), so comparing bytes shows which one was picked.
        ' A has all four and gets folder.jpg, B gets front.jpg, C cover.jpg and D other.jpg. E has
        ' none, so 1 is missing. T6's file is absent, so Location is "" and the track counts as
        ' dead.
        Save(Library(Track(1, "A", "folder.jpg", "front.jpg", "cover.jpg", "other.jpg"),
                     Track(2, "B", "front.jpg", "cover.jpg", "other.jpg"),
                     Track(3, "C", "cover.jpg", "other.jpg"),
                     Track(4, "D", "other.jpg"),
                     Track(5, "E"),
                     <track id="6" name="T6" kind="File" location="gone/6.mp3"/>))
        Open()
        ' With dead-track removal off, T6 is counted but kept, as the list of names after the run
        ' shows.
        Check("CheckBox_RemDead").Checked = False

        Start("Library")

        ' The one box is the results box that ends the run.
        Assert.Equal(1, Boxes.Count)
        Assert.Equal({1, 0, 4, 1}, {Form.deadTracks, Form.deletedTracks, Form.addedArtworks, Form.missingArtworks})
        Assert.Equal(File.ReadAllBytes(Path.Combine(Folder, "A", "folder.jpg")), ArtOf("T1"))
        Assert.Equal(File.ReadAllBytes(Path.Combine(Folder, "B", "front.jpg")), ArtOf("T2"))
        Assert.Equal(File.ReadAllBytes(Path.Combine(Folder, "C", "cover.jpg")), ArtOf("T3"))
        Assert.Equal(File.ReadAllBytes(Path.Combine(Folder, "D", "other.jpg")), ArtOf("T4"))
        Assert.Equal("T1 T2 T3 T4 T5 T6", TrackNames("Library"))
        Assert.Equal("Start", Button.Text)
        Assert.Equal("iArtworks 1.0", Form.Text)

        ' On the second run T6 is deleted, the four images now exist already, and T5, still
        ' without art, goes into a new "Without Artwork" playlist.
        Check("CheckBox_RemDead").Checked = True
        Check("CheckBox_creatplaylist").Checked = True
        Start("Library")

        Assert.Equal({1, 1, 4, 1}, {Form.deadTracks, Form.deletedTracks, Form.existedArtworks, Form.missingArtworks})
        Assert.Equal("T1 T2 T3 T4 T5", TrackNames("Library"))
        Assert.Equal("T5", TrackNames("Without Artwork"))
    End Sub

    <Fact>
    Public Sub Run_OnTracksWithArt_ShowsItOrOverwritesIt()
        ' At 5×3 this image is distinct from folder.jpg, which is 8×8, so the picture size proves
        ' that the stored art is the one shown.
        Dim art As Byte() = Jpeg(5, 3)
        Dim withArt As XElement = Track(1, "A", "folder.jpg")
        withArt.Add(<artwork><%= Convert.ToBase64String(art) %></artwork>)
        Save(Library(withArt))
        Open()

        Start("Library")

        ' Without Overwrite the existing art is counted and left as it was.
        Assert.Equal({1, 0}, {Form.existedArtworks, Form.overwrittenArtworks})
        Assert.Equal(New Size(5, 3), CType(Form.Controls("PictureBox1"), PictureBox).Image.Size)
        Assert.Equal(art, ArtOf("T1"))

        Check("CheckBox_Overwrite").Checked = True
        Start("Library")

        Assert.Equal({1, 1}, {Form.existedArtworks, Form.overwrittenArtworks})
        Assert.Equal(File.ReadAllBytes(Path.Combine(Folder, "A", "folder.jpg")), ArtOf("T1"))
    End Sub

    <Fact>
    Public Sub Cancel_StopsTheRunBeforeTheLastTrack_AndTheResultsStillCome()
        ' This makes 50 tracks with no images. The second click comes straight after the first and
        ' cancels the run. The test asserts only that some tracks were counted and that exactly
        ' one results box still appeared.
        Save(Library(Enumerable.Range(1, 50).Select(Function(i) Track(i, "E")).ToArray()))
        Open()
        Tree.SelectedNode = Node("Library")

        Button.PerformClick()
        Button.PerformClick()
        Pump(Function() Button.Text = "Start")

        Assert.Equal(1, Boxes.Count)
        Assert.True(Form.numTracks > 0)
    End Sub

    <Fact>
    Public Sub Close_YesQuitsTheStandIn_NoDoesNot()
        Save(Library(Track(1, "A")))
        Dim output As New StringWriter
        Dim console As TextWriter = System.Console.Out
        System.Console.SetOut(output)
        Try
            Open()
            Form.Close()
            Assert.Equal("Close Itunes, too?", Boxes.Single())
            Assert.Equal("", output.ToString())

            Open()
            Answer = "Yes"
            Form.Close()
            Assert.Contains("quit", output.ToString())
        Finally
            System.Console.SetOut(console)
        End Try
    End Sub

    <Fact>
    Public Sub Errors_StartWithNothingSelected_NoLibrary_UnreadableLibrary()
        ' The library has no playlists, so Start is clicked with no node selected.
        Save(<library><source name="Library" kind="Library"/></library>)
        Open()
        Button.PerformClick()
        Assert.Equal("Please select Playlist.", Boxes.Single())
        Assert.Equal("Start", Button.Text)
        Form.Close()

        Boxes.Clear()
        ' This file does not exist, so the detector reports iTunes as unavailable.
        Environment.SetEnvironmentVariable("ITUNES_LIBRARY", Path.Combine(Folder, "none.xml"))
        Open()
        Assert.Equal("iTunes not found on your PC.", Boxes.Single())
        Assert.False(Form.Visible)

        Boxes.Clear()
        File.WriteAllText(Path.Combine(Folder, "none.xml"), "not a library")
        Open()
        Assert.StartsWith("Problem with iTunes", Boxes.Single())
        Assert.False(Form.Visible)
    End Sub

    ' ---- the library the tests write ----

    ''' <summary>Folders T > F1 > G1 > X and T > F2 > P2, P2 current; Podcasts and the CD get no node.</summary>
    Private Function TreeLibrary() As XElement
        ' current="7" makes P2 the current playlist.
        Return <library current="7">
                   <source name="Library" kind="Library">
                       <playlist id="1" name="Library" kind="Library"/>
                       <playlist id="2" name="Mix" kind="User"/>
                       <playlist id="3" name="T" kind="User" special="Folder"/>
                       <playlist id="4" name="F1" kind="User" special="Folder" parent="3"/>
                       <playlist id="5" name="G1" kind="User" special="Folder" parent="4"/>
                       <playlist id="6" name="F2" kind="User" special="Folder" parent="3"/>
                       <playlist id="7" name="P2" kind="User" parent="6"/>
                       <playlist id="8" name="X" kind="User" parent="5"><item track="1"/><item track="2"/></playlist>
                       <playlist id="9" name="Podcasts" kind="User" special="Podcasts"/>
                   </source>
                   <source name="CD" kind="AudioCD">
                       <playlist id="10" name="Disc" kind="User"/>
                   </source>
               </library>
    End Function

    ''' <summary>A library whose library playlist holds the tracks, and is current.</summary>
    Private Function Library(ByVal ParamArray tracks As XElement()) As XElement
        Return <library current="1">
                   <source name="Library" kind="Library">
                       <playlist id="1" name="Library" kind="Library">
                           <%= From t In tracks Select <item track=<%= t.@id %>/> %>
                       </playlist>
                   </source>
                   <%= tracks %>
               </library>
    End Function

    ''' <summary>An empty track file in the album's folder, beside the named images, each of its own size.</summary>
    Private Function Track(ByVal id As Integer, ByVal album As String, ByVal ParamArray images As String()) As XElement
        ' The relative location "album/id.mp3" resolves against the folder of Library.xml, which
        ' is this test's Folder.
        Directory.CreateDirectory(Path.Combine(Folder, album))
        File.WriteAllBytes(Path.Combine(Folder, album, id & ".mp3"), New Byte() {})
        For i As Integer = 0 To images.Length - 1
            File.WriteAllBytes(Path.Combine(Folder, album, images(i)), Jpeg(8 + i, 8))
        Next
        Return <track id=<%= id %> name=<%= "T" & id %> kind="File" location=<%= album & "/" & id & ".mp3" %>/>
    End Function

    Private Function Jpeg(ByVal width As Integer, ByVal height As Integer) As Byte()
        Using picture As New Bitmap(width, height), stream As New MemoryStream
            picture.Save(stream, Imaging.ImageFormat.Jpeg)
            Return stream.ToArray()
        End Using
    End Function

    Private Sub Save(ByVal library As XElement)
        library.Save(Path.Combine(Folder, "Library.xml"))
        Environment.SetEnvironmentVariable("ITUNES_LIBRARY", Path.Combine(Folder, "Library.xml"))
    End Sub

    ' ---- the results, read through a fresh stand-in ----

    Private Function TrackNames(ByVal playlist As String) As String
        Dim tracks = New iTunesLib.iTunesApp().LibrarySource.Playlists.ItemByName(playlist).Tracks
        Return String.Join(" ", Enumerable.Range(1, tracks.Count).Select(Function(i) tracks.Item(i).Name))
    End Function

    Private Function ArtOf(ByVal name As String) As Byte()
        ' The number after "T" is used as a 1-based index into playlist 1's items. That holds
        ' because Library lists the items in argument order and the tests give ids 1, 2, 3… in
        ' that order. Only the first artwork is read.
        Dim tracks = New iTunesLib.iTunesApp().LibrarySource.Playlists.Item(1).Tracks
        Dim file As String = Path.Combine(Folder, "art.out")
        tracks.Item(CInt(name.Substring(1))).Artwork.Item(1).SaveArtworkToFile(file)
        Return IO.File.ReadAllBytes(file)
    End Function

    ' ---- the form ----

    Private Sub Open()
        ' The worker may touch the form only through Invoke; this makes any other touch throw.
        Control.CheckForIllegalCrossThreadCalls = True
        Form = New Main
        ' Closer starts before Show, so a box raised while the form loads is still recorded and
        ' shut.
        Closer.Start()
        Form.Show()
        Application.DoEvents()
    End Sub

    Private ReadOnly Property Tree As TreeView
        Get
            ' ControlCollection's key lookup searches only direct children, so these controls must
            ' sit directly on the form.
            Return CType(Form.Controls("tvPlayLists"), TreeView)
        End Get
    End Property

    Private ReadOnly Property Button As Button
        Get
            Return CType(Form.Controls("Button_Proc"), Button)
        End Get
    End Property

    Private Function Check(ByVal name As String) As CheckBox
        Return CType(Form.Controls(name), CheckBox)
    End Function

    Private Function Status(ByVal name As String) As String
        Return CType(Form.Controls("StatusStrip1"), StatusStrip).Items(name).Text
    End Function

    ''' <summary>
    ''' This is a depth-first search that returns the first node with that text in pre-order, or
    ''' Nothing.
    ''' </summary>
    Private Function Node(ByVal text As String, Optional ByVal nodes As TreeNodeCollection = Nothing) As TreeNode
        For Each n As TreeNode In If(nodes, Tree.Nodes)
            If n.Text = text Then Return n
            Dim found As TreeNode = Node(text, n.Nodes)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    ''' <summary>Each node as text:image, its children in brackets.</summary>
    Private Function Describe(ByVal nodes As TreeNodeCollection) As String
        ' For example, G1 with its child X becomes "G1:0(X:1)".
        Return String.Join(" ", From n As TreeNode In nodes
                                Select n.Text & ":" & n.ImageIndex & If(n.Nodes.Count > 0, "(" & Describe(n.Nodes) & ")", ""))
    End Function

    ''' <summary>Selects the playlist, clicks Start and pumps until the run and its results box are done.</summary>
    Private Sub Start(ByVal playlist As String)
        Tree.SelectedNode = Node(playlist)
        Button.PerformClick()
        Pump(Function() Button.Text = "Start")
    End Sub

    Private Sub Pump(ByVal done As Func(Of Boolean))
        ' The 30-second cap means a run that hangs fails the following asserts instead of blocking
        ' the test run.
        Dim until As Date = Now.AddSeconds(30)
        Do Until done() OrElse Now > until
            Application.DoEvents()
            ' The short sleep keeps the loop from spinning the CPU between message batches.
            Threading.Thread.Sleep(5)
        Loop
    End Sub

    ''' <summary>Records and shuts every box but the form; in a box that asks, clicks the Answer.</summary>
    Private Sub Closer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Closer.Tick
        ' ToArray copies OpenForms first, because closing a box while enumerating would change the
        ' collection. Every other form must have a private msgbox_text field; otherwise GetField
        ' gives Nothing and the tick throws.
        For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) TypeOf f IsNot Main).ToArray()
            Boxes.Add(CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box)))
            ' Ampersands are dropped because button text may carry a mnemonic, such as "&Yes".
            ' When no button matches Answer, the box is simply closed.
            Dim asked As Button = box.Controls.OfType(Of Button)().FirstOrDefault(Function(b) b.Text.Replace("&", "") = Answer)
            If asked IsNot Nothing Then asked.PerformClick() Else box.Close()
        Next
    End Sub

End Class
