' Connects to iTunes through its COM library and shows the library's playlists as a folder tree.
' For a chosen leaf playlist, it runs a BackgroundWorker over every track. The worker counts file
' tracks whose location is empty and can delete them. It adds or replaces artwork from jpg files
' in each track's folder, and can gather tracks left without artwork into a new playlist. Load
' calls LoadFromiTunes, which fills the tree through LoadPlayLists and RecurseTree; AfterSelect
' enables the Start button; Button_Proc_Click starts the worker. DoWork writes the public counters
' and current-track strings, which ProgressChanged and RunWorkerCompleted read on the UI thread.
Imports System
Imports System.Drawing
Imports System.Collections
Imports System.ComponentModel
Imports System.Windows.Forms
Imports iTunesLib
Imports System.IO.Path

Public Class Main
    Dim ctrack As String = ""
    ''' <summary>
    ''' Stays Nothing when the COM object cannot be created; LoadFromiTunes then exits the
    ''' application, and FormClosing skips the quit prompt.
    ''' </summary>
    Private WithEvents iTunesApp As iTunesLib.iTunesApp = Nothing
    Private mainLibrary As iTunesLib.IITSource
    Private LibPlaylists As iTunesLib.IITPlaylistCollection
    ''' <summary>
    ''' Read only by the guard at the top of LoadPlayLists, where False skips building the tree; no
    ''' shown code assigns it after this initialiser.
    ''' </summary>
    Private COMStateActive As Boolean = True
    Private Const ITTrackKindFile = 1
    ''' <summary>
    ''' Used in the window title at load, in the progress title and when the title is restored after
    ''' a run.
    ''' </summary>
    Private Const VER = "1.0"


    Public Structure idTags
        Public SourceID As Integer
        Public PlayListID As Integer
        Public TrackID As Integer
        Public TrackDatabaseID As Integer
        Sub New(ByVal SourceID As Integer, ByVal PlayListID As Integer, ByVal TrackID As Integer, ByVal TrackDatabaseID As Integer)
            Me.SourceID = SourceID
            Me.PlayListID = PlayListID
            Me.TrackID = TrackID
            Me.TrackDatabaseID = TrackDatabaseID
        End Sub
    End Structure


    ''' <summary>
    ''' A failure to create the detector is swallowed and leaves td as Nothing, which falls through
    ''' to connecting anyway; the application exits only when the detector exists and reports iTunes
    ''' as unavailable.
    ''' </summary>
    Private Sub iArtworks_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Me.Text = "iArtworks " & VER
        Dim td As ITDETECTORLib.iTunesDetector = Nothing
        Try
            td = New ITDETECTORLib.iTunesDetectorClass
        Catch ex As Exception

        End Try
        If Not td Is Nothing Then
            If td.IsiTunesAvailable Then
                LoadFromiTunes()
            Else
                'iTunes is not installed
                MsgBox("iTunes not found on your PC.")
                System.Windows.Forms.Application.Exit()
            End If
        Else
            'detector not available, try anyway
            LoadFromiTunes()
        End If
    End Sub

    ''' <summary>
    ''' The quit prompt appears only when a COM session was opened; the reference is dropped whether
    ''' or not the user chose to quit iTunes.
    ''' </summary>
    Private Sub iArtworx_unLoad(ByVal sender As Object, ByVal e As Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Not iTunesApp Is Nothing Then
            If MessageBox.Show("Close Itunes, too?", "Close iArtworx", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                iTunesApp.Quit()
            End If
            iTunesApp = Nothing
        End If
    End Sub

    ''' <summary>
    ''' A failed COM creation shows the exception message and leaves iTunesApp as Nothing, so the
    ''' Else branch never runs on a null object.
    ''' </summary>
    Private Sub LoadFromiTunes()
        Try
            iTunesApp = New iTunesLib.iTunesApp
        Catch l As Exception
            MsgBox("Problem with iTunes" & vbCrLf & l.Message)
        End Try

        If iTunesApp Is Nothing Then
            System.Windows.Forms.Application.Exit()
        Else
            ' The library source and its playlist collection are cached in fields here; the
            ' browser window is then minimised so iTunes stays out of the way while this form is
            ' used.
            mainLibrary = iTunesApp.LibrarySource() ' Will need this later
            LibPlaylists = mainLibrary.Playlists()  'and this

            iTunesApp.BrowserWindow.Minimized = True
            'look for good sources ie library, music store, cd etc
            Dim Sources As IITSourceCollection = iTunesApp.Sources()
            'collections use a 1-based index
            Dim v As Integer

            ' Sources are indexed from 1 to Count; only library-kind sources add nodes to the
            ' tree, and every other kind falls into the empty Case Else.
            For v = 1 To Sources.Count
                Select Case Sources.Item(v).Kind
                    Case ITSourceKind.ITSourceKindLibrary
                        LoadPlayLists(Sources.Item(v))
                    Case Else

                End Select
            Next
        End If

    End Sub

    ''' <summary>
    ''' Each node's Tag holds a playlist ID, and that ID is how children find their parent node. The
    ''' library playlist and each top-level user playlist of kind None or Folder become root nodes.
    ''' A nested user playlist is added under the node whose Tag equals its parent's ID, so it is
    ''' placed only if that parent node already exists. Image index 0 marks folders and 1 marks
    ''' playlists.
    ''' </summary>
    Private Sub LoadPlayLists(ByVal source As IITSource)
        Dim i As Integer = 1
        Dim subNode As TreeNode, myNodes As System.Collections.IEnumerator
        Dim listLibraryPlaylist As IITLibraryPlaylist
        Dim listPlaylist As IITPlaylist
        Dim listUserPlaylist As IITUserPlaylist
        Dim parentNode As TreeNode = Nothing
        If Not COMStateActive Then Exit Sub
        ToolStripStatusLabel_TrackCountInfo.Text = "Adding " & source.Name
        ' The AfterSelect handler is detached while nodes are selected during the build, so the
        ' per-node playlist lookup does not run; it is reattached after the loop.
        RemoveHandler tvPlayLists.AfterSelect, AddressOf tvPlayLists_AfterSelect
        ' Playlists.Count is read again on each pass, and the 1-based index runs from 1 to that
        ' count.
        Do While i <= source.Playlists.Count
            'iTunes will crash if I don't hold these otherwise local copies and can't work
            ' with playlists reliablily.
            listPlaylist = source.Playlists.Item(i)
            ' Cleared on each pass so the selection step below sees only the node created for this
            ' playlist.
            parentNode = Nothing
            subNode = Nothing
            If listPlaylist.Kind = ITPlaylistKind.ITPlaylistKindLibrary Then
                listLibraryPlaylist = listPlaylist
                parentNode = New TreeNode(listPlaylist.Name)
                parentNode.Tag = listPlaylist.playlistID
                tvPlayLists.Nodes.Add(parentNode)
                parentNode.ImageIndex = 1
                parentNode.SelectedImageIndex = 1
            ElseIf listPlaylist.Kind = ITPlaylistKind.ITPlaylistKindUser Then
                listUserPlaylist = listPlaylist
                ' A user playlist with no parent becomes a root only when its SpecialKind is None
                ' or Folder; any other special kind is not added.
                If listUserPlaylist.Parent Is Nothing Then
                    If listUserPlaylist.SpecialKind = ITUserPlaylistSpecialKind.ITUserPlaylistSpecialKindNone _
                        Or listUserPlaylist.SpecialKind = ITUserPlaylistSpecialKind.ITUserPlaylistSpecialKindFolder Then
                        'orphaned or top level, either way, add it
                        parentNode = New TreeNode(listPlaylist.Name)
                        parentNode.Tag = listPlaylist.playlistID
                        If listUserPlaylist.SpecialKind = ITUserPlaylistSpecialKind.ITUserPlaylistSpecialKindFolder Then
                            parentNode.ImageIndex = 0
                            parentNode.SelectedImageIndex = 0
                        Else
                            parentNode.ImageIndex = 1
                            parentNode.SelectedImageIndex = 1
                        End If
                        tvPlayLists.Nodes.Add(parentNode)
                    End If
                Else
                    ' Looking for the parent
                    ' This is recursive
                    myNodes = tvPlayLists.Nodes.GetEnumerator()
                    Try
                        While myNodes.MoveNext()
                            parentNode = CType(myNodes.Current, TreeNode)

                            ' Tag is an Object compared with an integer ID, so the comparison is
                            ' late-bound; the roots are checked here, and their descendants
                            ' through RecurseTree below.
                            If parentNode.Tag = listUserPlaylist.Parent.playlistID() Then
                                subNode = New TreeNode(listUserPlaylist.Name)
                                subNode.Tag = listUserPlaylist.playlistID
                                'subnodes into master so it is a folder.
                                If listUserPlaylist.SpecialKind = ITUserPlaylistSpecialKind.ITUserPlaylistSpecialKindFolder Then
                                    subNode.ImageIndex = 0
                                    subNode.SelectedImageIndex = 0
                                Else
                                    subNode.ImageIndex = 1
                                    subNode.SelectedImageIndex = 1
                                End If
                                parentNode.Nodes.Add(subNode)
                                ' Leaving the loop after the first match means the playlist is
                                ' added under one parent only.
                                Exit While  'optimize response once added
                            Else
                                'look deeper
                                If parentNode.Nodes.Count > 0 Then
                                    ' Searches every level below this root for the parent ID; a
                                    ' non-null result becomes the node the new child is attached
                                    ' to.
                                    subNode = RecurseTree(parentNode, listUserPlaylist.Parent.playlistID)
                                    If Not subNode Is Nothing Then
                                        parentNode = subNode  'master is now the found parent
                                        ' child in nested object
                                        subNode = New TreeNode(listUserPlaylist.Name)
                                        subNode.Tag = listUserPlaylist.playlistID
                                        If listUserPlaylist.SpecialKind = ITUserPlaylistSpecialKind.ITUserPlaylistSpecialKindFolder Then
                                            subNode.ImageIndex = 0
                                            subNode.SelectedImageIndex = 0
                                        Else
                                            subNode.ImageIndex = 1
                                            subNode.SelectedImageIndex = 1
                                        End If
                                        parentNode.Nodes.Add(subNode)
                                        Exit While 'found it
                                    End If
                                End If
                            End If
                        End While
                    Finally
                        ' The enumerator is disposed only when it implements IDisposable,
                        ' mirroring what a For Each loop would do.
                        If TypeOf myNodes Is IDisposable Then
                            TryCast(myNodes, IDisposable).Dispose()
                        End If
                    End Try
                End If
            End If
            ' A playlist whose name matches iTunes' current playlist is selected: the nested node
            ' if one was made on this pass, otherwise the root node.
            If Not iTunesApp.CurrentPlaylist Is Nothing Then
                If listPlaylist.Name = iTunesApp.CurrentPlaylist.Name Then
                    If Not subNode Is Nothing Then
                        tvPlayLists.SelectedNode = subNode
                    Else

                        tvPlayLists.SelectedNode = parentNode
                    End If
                End If
            End If
            i += 1
        Loop
        AddHandler tvPlayLists.AfterSelect, AddressOf tvPlayLists_AfterSelect

        ' Clearing and then restoring the selection after the handler is back makes AfterSelect
        ' fire once for the stored node, which enables Start and shows that playlist's track
        ' count.
        If Not tvPlayLists.SelectedNode Is Nothing Then
            Dim StoreNode As TreeNode = tvPlayLists.SelectedNode
            tvPlayLists.SelectedNode = Nothing
            tvPlayLists.SelectedNode = StoreNode
        End If


        ToolStripStatusLabel_TrackCountInfo.Text = "- / - tracks"
    End Sub

    ''' <summary>
    ''' Depth-first, pre-order search of the descendants of tvn, not tvn itself, for the first node
    ''' whose Tag equals find; returns Nothing when there is none. Example: for A containing B,
    ''' which contains C, calling it on A with C's ID checks B, recurses into B, returns C, and the
    ''' loop over A's children stops.
    ''' </summary>
    Private Function RecurseTree(ByVal tvn As TreeNode, ByVal find As Integer) As TreeNode
        Dim RecurseNode As TreeNode, SaveNode As TreeNode, myNodes As IEnumerator
        SaveNode = Nothing
        myNodes = tvn.Nodes.GetEnumerator()
        Try
            While myNodes.MoveNext()
                RecurseNode = myNodes.Current
                If RecurseNode.Tag = find Then
                    SaveNode = RecurseNode
                    Exit While
                Else
                    If RecurseNode.Nodes.Count > 0 Then
                        SaveNode = RecurseTree(RecurseNode, find)
                        If Not SaveNode Is Nothing Then Exit While
                    End If
                End If
            End While
        Finally
            If TypeOf myNodes Is IDisposable Then
                TryCast(myNodes, IDisposable).Dispose()
            End If
        End Try
        Return SaveNode
    End Function

    ''' <summary>
    ''' A node with no descendants is treated as a playlist: its text is looked up by name in each
    ''' source in turn, and the first non-null match gives the track count. Lookup exceptions count
    ''' as not found. Start is enabled even when no source matches. A node with descendants only
    ''' toggles its expansion and disables Start.
    ''' </summary>
    Private Sub tvPlayLists_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvPlayLists.AfterSelect

        ' GetNodeCount(True) counts descendants at every depth, so 0 means a leaf; a folder with
        ' no children also takes this branch.
        If tvPlayLists.SelectedNode.GetNodeCount(True) = 0 Then
            Dim i As Integer
            Dim playlist As IITPlaylist
            Dim Sources As IITSourceCollection

            Sources = iTunesApp.Sources()
            playlist = Nothing
            Button_Proc.Enabled = True
            For i = 1 To Sources.Count
                Try
                    playlist = Sources.Item(i).Playlists.ItemByName(tvPlayLists.SelectedNode.Text)
                    If Not playlist Is Nothing Then Exit For
                Catch ex As Exception
                    playlist = Nothing
                End Try
            Next
            If Not playlist Is Nothing Then

                ' The status text shows "- / N tracks", where N is the Tracks count of the first
                ' playlist found by name.
                ToolStripStatusLabel_TrackCountInfo.Text = "- / " & playlist.Tracks.Count.ToString & " tracks"
                ToolStripStatusLabel_Percentage.Text = "- %"
            End If
        Else

            If tvPlayLists.SelectedNode.IsExpanded() Then
                tvPlayLists.SelectedNode.Collapse()
            Else

                tvPlayLists.SelectedNode.ExpandAll()
            End If
            ToolStripStatusLabel_TrackCountInfo.Text = "- / ? tracks"
            Button_Proc.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Acts only on nodes without descendants; nodes that have children are expanded or collapsed
    ''' in AfterSelect instead.
    ''' </summary>
    Private Sub tvPlayLists_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles tvPlayLists.NodeMouseClick
        If e.Node.GetNodeCount(True) = 0 Then
            If e.Node.IsExpanded() Then
                e.Node.Collapse()
            Else
                e.Node.ExpandAll()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Guarantees a trailing backslash so a file name can be appended directly, e.g. "C:\App"
    ''' becomes "C:\App\" and then "C:\App\tmp.jpg".
    ''' </summary>
    Function GetAppPath() As String
        Dim AppPath As String = Application.StartupPath
        If Strings.Right(AppPath, 1) <> "\" Then
            AppPath = AppPath & "\"
        End If
        Return AppPath
    End Function

    ''' <summary>
    ''' 0 means idle and 1 means a run is in progress; Button_Proc_Click uses it to choose start or
    ''' cancel. It is set back to 0 on the start paths that find no playlist, on the worker's
    ''' null-track exit and in RunWorkerCompleted.
    ''' </summary>
    Dim ProcessingFlag As Integer = 0


    ''' <summary>
    ''' These counters are reset by Button_Proc_Click before each run, written by DoWork on the
    ''' worker thread and read by the progress and completion handlers on the UI thread.
    ''' </summary>
    Public deadTracks As Integer
    Public deletedTracks As Integer
    Public addedArtworks As Integer
    Public existedArtworks As Integer
    Public overwrittenArtworks As Integer
    Public missingArtworks As Integer
    ''' <summary>
    ''' numTracks counts down the tracks still to process, and TotalTracks holds the playlist size;
    ''' both drive the progress fraction and the "done / total" text.
    ''' </summary>
    Public numTracks As Integer
    Public TotalTracks As Integer
    ''' <summary>
    ''' Details of the track being processed, copied into the info labels on each progress report.
    ''' </summary>
    Public currAlbumInfo As String
    Public currArtistInfo As String
    Public currTitleInfo As String

    ''' <summary>
    ''' Toggles between starting and cancelling a run. Cancel only requests a stop: the worker
    ''' checks the request once per track, and the UI is reset in RunWorkerCompleted.
    ''' </summary>
    Private Sub Button_Proc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Proc.Click
        If (ProcessingFlag = 0) Then
            '============================================================
            '==============START PROCESSING==============================

            ProcessingFlag = 1
            Button_Proc.Text = "Cancel"
            deadTracks = 0
            deletedTracks = 0
            addedArtworks = 0
            existedArtworks = 0
            overwrittenArtworks = 0
            missingArtworks = 0
            numTracks = 0
            TotalTracks = 0

            ' The selection must be a leaf; the playlist is then resolved by node text across all
            ' sources, exactly as in AfterSelect.
            If tvPlayLists.SelectedNode IsNot Nothing AndAlso tvPlayLists.SelectedNode.GetNodeCount(True) = 0 Then
                Dim i As Integer

                Dim playlist As IITPlaylist
                Dim Sources As IITSourceCollection

                Sources = iTunesApp.Sources()
                playlist = Nothing

                ToolStripProgressBar1.Value = 0
                For i = 1 To Sources.Count
                    Try
                        playlist = Sources.Item(i).Playlists.ItemByName(tvPlayLists.SelectedNode.Text)
                        If Not playlist Is Nothing Then Exit For
                    Catch ex As Exception
                        playlist = Nothing
                    End Try
                Next
                ' The playlist object is handed to the worker as its argument; when no source has
                ' it, the button returns to idle and no run starts.
                If Not playlist Is Nothing Then
                    'playlist selected, start count and do the processing
                    BackgroundWorker1.RunWorkerAsync(playlist)
                Else
                    ProcessingFlag = 0
                    Button_Proc.Text = "Start"
                End If
            Else
                MsgBox("Please select Playlist.")
                ProcessingFlag = 0
                Button_Proc.Text = "Start"
            End If


            '==============STOP PROCESSING==============================
            '============================================================

        Else
            ' This only sets CancellationPending, which DoWork reads at the top of each track.
            BackgroundWorker1.CancelAsync()
        End If
    End Sub

    ''' <summary>
    ''' Runs off the UI thread and walks the playlist from its last track to its first. A file track
    ''' with an empty location is counted as dead and may be deleted. A track that already has
    ''' artwork gets it replaced from a folder image, or only previewed. A track without artwork
    ''' gets one added from a folder image, or is recorded as missing. PictureBox and button updates
    ''' go through Invoke; the check boxes are read directly.
    ''' </summary>
    Private Sub bgWorker_DoWork(ByVal sender As Object, _
        ByVal e As DoWorkEventArgs) Handles BackgroundWorker1.DoWork

        ' Do some time-consuming work on this thread.
        Dim playlist As IITPlaylist = DirectCast(e.Argument, _
                                                    iTunesLib.IITPlaylist)
        ' Assign the result of the computation
        ' to the Result property of the DoWorkEventArgs
        ' object. This is will be available to the 
        ' RunWorkerCompleted eventhandler.
        Dim worker As BackgroundWorker = CType(sender, BackgroundWorker)

        '==============MAIN PROCESSING==============================
        Dim curTrack As IITTrack
        Dim progress As Double
        ' Resized below to numTracks, which in VB is the upper bound, giving numTracks + 1 slots;
        ' each track adds at most one entry, so 50 tracks give 51 slots and at most 50 used.
        Dim missingArtworkTracks(100) As IITTrack
        Dim newPlaylist As IITPlaylist

        'find next track
        numTracks = playlist.Tracks.Count
        TotalTracks = playlist.Tracks.Count
        ReDim missingArtworkTracks(numTracks)

        ' Counting down means a deleted dead track sits at an index already visited, so the lower
        ' indices still to be processed keep their positions. An empty playlist skips the loop, so
        ' the progress division never sees a zero total.
        Do While numTracks <> 0

            ' Perform a time consuming operation and report progress.
            If worker.CancellationPending Then
                ' Returning with e.Cancel set makes RunWorkerCompleted see Cancelled, and the
                ' missing-artwork playlist is not created.
                e.Cancel = True
                Exit Sub
            End If

            curTrack = playlist.Tracks.Item(numTracks)

            ' This exit sets no Result; ProcessingFlag and the button text are reset here, and
            ' RunWorkerCompleted still runs afterwards.
            If curTrack Is Nothing Then
                MsgBox("Failed to load track.")
                ProcessingFlag = 0
                Button_Proc.Invoke(New MethodInvoker(Sub() Button_Proc.Text = "Start"))
                Exit Sub
            End If

            ' Plain fields written on this thread and read in ProgressChanged, so a report shows
            ' whichever track was stored last.
            currAlbumInfo = curTrack.Album
            currArtistInfo = curTrack.Artist
            currTitleInfo = curTrack.Name

            ' Uses And, so both conditions are always evaluated; only file-kind tracks with an
            ' empty location count as dead, and every other track goes to the artwork branch.
            If (curTrack.Kind = ITTrackKind.ITTrackKindFile) And (curTrack.location = "") Then

                'Dead track
                deadTracks = deadTracks + 1

                If CheckBox_RemDead.Checked Then
                    Try
                        ' Delete failures are swallowed, so deletedTracks counts only successful
                        ' deletions while deadTracks counts every dead track found.
                        curTrack.Delete()
                        deletedTracks = deletedTracks + 1
                    Catch ex As Exception

                    End Try
                End If
            Else
                Dim coll As IITArtworkCollection = curTrack.Artwork

                ' Only the first artwork (index 1) is used; existedArtworks counts the track
                ' whether or not it is overwritten later.
                If coll.Count > 0 Then
                    existedArtworks = existedArtworks + 1
                    Dim myArtwork As IITArtwork = Nothing

                    myArtwork = coll.Item(1)



                    ' Replacement files are tried in this order: folder.jpg, front.jpg, cover.jpg,
                    ' then the first entry returned by GetFiles for *.jpg. Failures are swallowed,
                    ' so a failed replacement raises no counter beyond existedArtworks.
                    If CheckBox_Overwrite.Checked Then
                        Dim AlbumPath As String = System.IO.Path.GetDirectoryName(curTrack.Location)
                        Dim files() As String
                        If System.IO.File.Exists(Combine(AlbumPath, "folder.jpg")) Then
                            Try
                                If CheckBox_ShowArt.Checked Then
                                    ' Invoke runs the assignment on the UI thread and blocks the
                                    ' worker until it completes, so the preview shows before the
                                    ' artwork is written.
                                    PictureBox1.Invoke(New MethodInvoker(Sub() PictureBox1.Image = Image.FromFile(Combine(AlbumPath, "folder.jpg"))))
                                End If
                                myArtwork.SetArtworkFromFile(Combine(AlbumPath, "folder.jpg"))
                                overwrittenArtworks = overwrittenArtworks + 1
                            Catch ex As Exception

                            End Try
                        ElseIf System.IO.File.Exists(Combine(AlbumPath, "front.jpg")) Then
                            Try
                                If CheckBox_ShowArt.Checked Then
                                    PictureBox1.Invoke(New MethodInvoker(Sub() PictureBox1.Image = Image.FromFile(Combine(AlbumPath, "front.jpg"))))
                                End If
                                myArtwork.SetArtworkFromFile(Combine(AlbumPath, "front.jpg"))
                                overwrittenArtworks = overwrittenArtworks + 1
                            Catch ex As Exception

                            End Try
                        ElseIf System.IO.File.Exists(Combine(AlbumPath, "cover.jpg")) Then
                            Try
                                If CheckBox_ShowArt.Checked Then
                                    PictureBox1.Invoke(New MethodInvoker(Sub() PictureBox1.Image = Image.FromFile(Combine(AlbumPath, "cover.jpg"))))
                                End If
                                myArtwork.SetArtworkFromFile(Combine(AlbumPath, "cover.jpg"))
                                overwrittenArtworks = overwrittenArtworks + 1
                            Catch ex As Exception

                            End Try
                        Else
                            ' Reached only when none of the three named files exists; with no jpg
                            ' files at all, the existing artwork is left unchanged.
                            files = System.IO.Directory.GetFiles(AlbumPath, "*.jpg")
                            If files.Length > 0 Then
                                Try
                                    If CheckBox_ShowArt.Checked Then
                                        PictureBox1.Invoke(New MethodInvoker(Sub() PictureBox1.Image = Image.FromFile(files(0))))
                                    End If
                                    myArtwork.SetArtworkFromFile(files(0))
                                    overwrittenArtworks = overwrittenArtworks + 1
                                Catch ex As Exception

                                End Try
                            End If
                        End If
                    Else
                        ' Without overwrite, the existing artwork is only previewed. It is
                        ' exported to tmp.jpg in the application folder, read through a stream and
                        ' copied into a new Bitmap, so the stream can be closed without affecting
                        ' the image being displayed.
                        If CheckBox_ShowArt.Checked Then
                            Try
                                myArtwork.SaveArtworkToFile(GetAppPath() & "tmp.jpg")
                                Dim tmpStream As New System.IO.FileStream(GetAppPath() & "tmp.jpg", IO.FileMode.Open, IO.FileAccess.Read)
                                Try
                                    PictureBox1.Invoke(New MethodInvoker(Sub() PictureBox1.Image = New Bitmap(Image.FromStream(tmpStream))))
                                    tmpStream.Close()
                                Catch ex As Exception
                                    tmpStream.Close()
                                End Try
                            Catch ex As Exception
                            End Try

                        End If

                    End If
                Else
                    ' Same file search order as the overwrite branch. Here a failure to add the
                    ' artwork, or finding no jpg at all, records the track as missing instead of
                    ' being ignored.
                    Dim AlbumPath As String = System.IO.Path.GetDirectoryName(curTrack.Location)
                    Dim files() As String
                    If System.IO.File.Exists(Combine(AlbumPath, "folder.jpg")) Then
                        Try
                            If CheckBox_ShowArt.Checked Then
                                PictureBox1.Invoke(New MethodInvoker(Sub() PictureBox1.Image = Image.FromFile(Combine(AlbumPath, "folder.jpg"))))
                            End If
                            curTrack.AddArtworkFromFile(Combine(AlbumPath, "folder.jpg"))
                            addedArtworks = addedArtworks + 1
                        Catch ex As Exception
                            ' missingArtworks is the next free slot, so the track is stored first
                            ' and the count raised afterwards.
                            missingArtworkTracks(missingArtworks) = curTrack
                            missingArtworks = missingArtworks + 1
                        End Try
                    ElseIf System.IO.File.Exists(Combine(AlbumPath, "front.jpg")) Then
                        Try
                            If CheckBox_ShowArt.Checked Then
                                PictureBox1.Invoke(New MethodInvoker(Sub() PictureBox1.Image = Image.FromFile(Combine(AlbumPath, "front.jpg"))))
                            End If
                            curTrack.AddArtworkFromFile(Combine(AlbumPath, "front.jpg"))
                            addedArtworks = addedArtworks + 1
                        Catch ex As Exception
                            missingArtworkTracks(missingArtworks) = curTrack
                            missingArtworks = missingArtworks + 1
                        End Try
                    ElseIf System.IO.File.Exists(Combine(AlbumPath, "cover.jpg")) Then
                        Try
                            If CheckBox_ShowArt.Checked Then
                                PictureBox1.Invoke(New MethodInvoker(Sub() PictureBox1.Image = Image.FromFile(Combine(AlbumPath, "cover.jpg"))))
                            End If
                            curTrack.AddArtworkFromFile(Combine(AlbumPath, "cover.jpg"))
                            addedArtworks = addedArtworks + 1
                        Catch ex As Exception
                            missingArtworkTracks(missingArtworks) = curTrack
                            missingArtworks = missingArtworks + 1
                        End Try
                    Else
                        files = System.IO.Directory.GetFiles(AlbumPath, "*.jpg")
                        If files.Length > 0 Then
                            Try
                                If CheckBox_ShowArt.Checked Then
                                    PictureBox1.Invoke(New MethodInvoker(Sub() PictureBox1.Image = Image.FromFile(files(0))))
                                End If
                                curTrack.AddArtworkFromFile(files(0))
                                addedArtworks = addedArtworks + 1
                            Catch ex As Exception
                                missingArtworkTracks(missingArtworks) = curTrack
                                missingArtworks = missingArtworks + 1
                            End Try
                        Else
                            ' missingArtworks is both the count and the next free slot, so slots
                            ' 0..missingArtworks-1 are always filled.
                            missingArtworkTracks(missingArtworks) = curTrack
                            missingArtworks = missingArtworks + 1
                        End If
                    End If
                End If
            End If

            ' Progress is on a 0–1000 scale, i.e. tenths of a percent. Example: 200 tracks with 3
            ' done leaves numTracks at 197, giving (200 − 197) / 200 × 1000 = 15, which is shown
            ' as "1.5 %".
            numTracks = numTracks - 1
            progress = (TotalTracks - numTracks) / TotalTracks * 1000
            worker.ReportProgress(CInt(progress))
        Loop


        ' Reached only after the loop ends without cancellation; And evaluates both sides, and the
        ' new playlist receives slots 0 to missingArtworks − 1 in the order they were found.
        If (CheckBox_creatplaylist.Checked And (missingArtworks > 0)) Then
            newPlaylist = iTunesApp.CreatePlaylist("Without Artwork")
            For i As Integer = 0 To (missingArtworks - 1)
                newPlaylist.AddTrack(missingArtworkTracks(i))
            Next
        End If

        ' Set on normal completion; RunWorkerCompleted builds its message from the counters and
        ' labels, not from this value.
        e.Result = "Complete!"
    End Sub

    ''' <summary>
    ''' Runs on the UI thread and reads the shared fields at the moment it runs, not at the moment
    ''' of the report. Example: a value of 50 gives "5.0 %" and the title "[  5%] iArtworks 1.0",
    ''' since {0,3:#0} pads the whole percentage to three characters.
    ''' </summary>
    Private Sub bgWorker_ProgressChanged(ByVal sender As Object, _
    ByVal e As ProgressChangedEventArgs) Handles BackgroundWorker1.ProgressChanged
        ToolStripProgressBar1.Value = e.ProgressPercentage
        ToolStripStatusLabel_TrackCountInfo.Text = (TotalTracks - numTracks) & " / " & TotalTracks & " tracks"
        ToolStripStatusLabel_Percentage.Text = Format(ToolStripProgressBar1.Value / 10, "0.0") & " %"
        Me.Text = "[" & String.Format("{0,3:#0}", ToolStripProgressBar1.Value / 10) & "%] iArtworks " & VER
        AlbumInfo.Text = currAlbumInfo
        ArtistInfo.Text = currArtistInfo
        TitleInfo.Text = currTitleInfo
    End Sub

    ''' <summary>
    ''' Builds the summary from the status labels, which still hold the last progress report, and
    ''' from the counters, then appends any worker exception message. After the message box it
    ''' resets the progress bar, ProcessingFlag, the button text and the title.
    ''' </summary>
    Private Sub bgWorker_RunWorkerCompleted( _
        ByVal sender As Object, _
        ByVal e As RunWorkerCompletedEventArgs) _
        Handles BackgroundWorker1.RunWorkerCompleted

        Dim StoreNode As TreeNode = Nothing

        Dim strMessage As String
        strMessage = "<Results>" & vbCrLf & vbCrLf
        strMessage = strMessage & ToolStripStatusLabel_TrackCountInfo.Text & vbCrLf
        strMessage = strMessage & ToolStripStatusLabel_Percentage.Text & " completed." & vbCrLf & vbCrLf
        strMessage = strMessage & "-----dead track------" & vbCrLf
        strMessage = strMessage & deadTracks & " dead tracks" & vbCrLf
        strMessage = strMessage & deletedTracks & " deleated tracks" & vbCrLf
        strMessage = strMessage & "------artwork--------" & vbCrLf
        strMessage = strMessage & existedArtworks & " existed" & vbCrLf
        strMessage = strMessage & overwrittenArtworks & " overwritten" & vbCrLf
        strMessage = strMessage & addedArtworks & " added" & vbCrLf
        strMessage = strMessage & "======================" & vbCrLf
        strMessage = strMessage & missingArtworks & " missing artworks" & vbCrLf
        If Not e.Error Is Nothing Then strMessage = strMessage & e.Error.Message & vbCrLf
        ' Mirrors the worker's playlist condition and adds the requirement that the run was
        ' neither cancelled nor ended by an exception.
        If (CheckBox_creatplaylist.Checked And (missingArtworks > 0)) And Not e.Cancelled And e.Error Is Nothing Then
            strMessage = strMessage & " Playlist created."
        End If


        MsgBox(strMessage)

        ToolStripStatusLabel_Percentage.Text = "- %"

        '--------------reset progress bar-------------
        ToolStripProgressBar1.Value = 0
        ProcessingFlag = 0
        Button_Proc.Text = "Start"
        Me.Text = "iArtworks " & VER
        '===========================================
        If Not tvPlayLists.SelectedNode Is Nothing Then
            StoreNode = tvPlayLists.SelectedNode
            tvPlayLists.SelectedNode = Nothing
            tvPlayLists.SelectedNode = StoreNode
        End If


    End Sub

End Class
