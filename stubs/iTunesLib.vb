' Stand-in for iTunes, so that iArtworx runs without it: only the types and members that
' iArtworx calls. The library is one XML file, named by the environment variable ITUNES_LIBRARY;
' every answer is read from it and every change is written back to it at once.
Imports System.IO
Imports System.Xml

Namespace iTunesLib

    Public Enum ITSourceKind
        ITSourceKindUnknown
        ITSourceKindLibrary
        ITSourceKindAudioCD
    End Enum

    Public Enum ITPlaylistKind
        ITPlaylistKindUnknown
        ITPlaylistKindLibrary
        ITPlaylistKindUser
    End Enum

    Public Enum ITUserPlaylistSpecialKind
        ITUserPlaylistSpecialKindNone
        ITUserPlaylistSpecialKindFolder
        ITUserPlaylistSpecialKindPodcasts
    End Enum

    Public Enum ITTrackKind
        ITTrackKindUnknown
        ITTrackKindFile
        ITTrackKindURL
    End Enum

    ''' <summary>
    ''' Creating the real iTunes application object starts iTunes; this stub only loads the XML file
    ''' that ITUNES_LIBRARY names and starts no program.
    ''' </summary>
    Public Class iTunesApp
        Friend ReadOnly Doc As New XmlDocument
        Private ReadOnly LibraryFile As String = Environment.GetEnvironmentVariable("ITUNES_LIBRARY")

        ''' <summary>Throws when the library file can't be read.</summary>
        Public Sub New()
            Doc.Load(LibraryFile)
        End Sub

        ''' <summary>
        ''' The real Minimized property minimizes or restores the iTunes window; here it is only a
        ''' stored flag and no window changes.
        ''' </summary>
        Public ReadOnly Property BrowserWindow As New IITBrowserWindow

        Public ReadOnly Property Sources As IITSourceCollection
            Get
                Return New IITSourceCollection(Me)
            End Get
        End Property

        Public ReadOnly Property LibrarySource As IITSource
            Get
                Dim all As IITSourceCollection = Sources
                For i As Integer = 1 To all.Count
                    If all.Item(i).Kind = ITSourceKind.ITSourceKindLibrary Then Return all.Item(i)
                Next
                Return Nothing
            End Get
        End Property

        ''' <summary>The playlist whose id the library's "current" attribute holds, or Nothing.</summary>
        Public ReadOnly Property CurrentPlaylist As IITPlaylist
            Get
                Return Playlist(Doc.DocumentElement.GetAttribute("current"))
            End Get
        End Property

        Public Function CreatePlaylist(ByVal name As String) As IITPlaylist
            Dim id As Integer = 0
            For Each other As XmlElement In Doc.GetElementsByTagName("playlist")
                id = Math.Max(id, CInt(other.GetAttribute("id")))
            Next
            Dim element As XmlElement = Doc.CreateElement("playlist")
            element.SetAttribute("id", CStr(id + 1))
            element.SetAttribute("name", name)
            element.SetAttribute("kind", "User")
            LibrarySource.Element.AppendChild(element)
            Save()
            Return Playlist(element)
        End Function

        ''' <summary>Ends the stand-in's work, as closing iTunes would; the library is saved already.</summary>
        Public Sub Quit()
            Console.WriteLine("iTunes stand-in: quit")
        End Sub

        Friend Sub Save()
            Doc.Save(LibraryFile)
        End Sub

        ''' <summary>Resolves a track's location against the library file's folder.</summary>
        Friend Function FullPath(ByVal location As String) As String
            Return Path.GetFullPath(Path.Combine(Path.GetDirectoryName(Path.GetFullPath(LibraryFile)), location))
        End Function

        Friend Function Playlist(ByVal id As String) As IITPlaylist
            For Each element As XmlElement In Doc.GetElementsByTagName("playlist")
                If element.GetAttribute("id") = id Then Return Playlist(element)
            Next
            Return Nothing
        End Function

        Friend Function Playlist(ByVal element As XmlElement) As IITPlaylist
            If element.GetAttribute("kind") = "Library" Then Return New IITLibraryPlaylist(Me, element)
            Return New IITUserPlaylist(Me, element)
        End Function

        Friend Function Track(ByVal id As String) As IITTrack
            For Each element As XmlElement In Doc.DocumentElement.SelectNodes("track")
                If element.GetAttribute("id") = id Then Return New IITTrack(Me, element)
            Next
            Return Nothing
        End Function
    End Class

    Public Class IITBrowserWindow
        Public Property Minimized As Boolean
    End Class

    ''' <summary>An object of the library, kept as an element of its file.</summary>
    Public MustInherit Class LibraryElement
        Friend ReadOnly App As iTunesApp
        Friend ReadOnly Element As XmlElement

        Friend Sub New(ByVal app As iTunesApp, ByVal element As XmlElement)
            Me.App = app
            Me.Element = element
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return Element.GetAttribute("name")
            End Get
        End Property

        ''' <summary>An attribute that holds the end of an enum's member name, "Library" for ITSourceKindLibrary.</summary>
        Friend Function EnumAttribute(Of T)(ByVal attribute As String, ByVal otherwise As String) As T
            Dim value As String = Element.GetAttribute(attribute)
            If value = "" Then value = otherwise
            Return CType([Enum].Parse(GetType(T), GetType(T).Name & value), T)
        End Function
    End Class

    ''' <summary>The child elements of one tag, read again on every call, 1-based.</summary>
    Public MustInherit Class LibraryCollection
        Inherits LibraryElement
        Private ReadOnly Tag As String

        Friend Sub New(ByVal app As iTunesApp, ByVal element As XmlElement, ByVal tag As String)
            MyBase.New(app, element)
            Me.Tag = tag
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return Element.SelectNodes(Tag).Count
            End Get
        End Property

        Protected Function ElementAt(ByVal index As Integer) As XmlElement
            Return Element.SelectNodes(Tag)(index - 1)
        End Function
    End Class

    Public Class IITSourceCollection
        Inherits LibraryCollection

        Friend Sub New(ByVal app As iTunesApp)
            MyBase.New(app, app.Doc.DocumentElement, "source")
        End Sub

        Public ReadOnly Property Item(ByVal index As Integer) As IITSource
            Get
                Return New IITSource(App, ElementAt(index))
            End Get
        End Property
    End Class

    Public Class IITSource
        Inherits LibraryElement

        Friend Sub New(ByVal app As iTunesApp, ByVal element As XmlElement)
            MyBase.New(app, element)
        End Sub

        Public ReadOnly Property Kind As ITSourceKind
            Get
                Return EnumAttribute(Of ITSourceKind)("kind", "Unknown")
            End Get
        End Property

        Public ReadOnly Property Playlists As IITPlaylistCollection
            Get
                Return New IITPlaylistCollection(App, Element)
            End Get
        End Property
    End Class

    Public Class IITPlaylistCollection
        Inherits LibraryCollection

        Friend Sub New(ByVal app As iTunesApp, ByVal source As XmlElement)
            MyBase.New(app, source, "playlist")
        End Sub

        Public ReadOnly Property Item(ByVal index As Integer) As IITPlaylist
            Get
                Return App.Playlist(ElementAt(index))
            End Get
        End Property

        Public ReadOnly Property ItemByName(ByVal name As String) As IITPlaylist
            Get
                For i As Integer = 1 To Count
                    If ElementAt(i).GetAttribute("name") = name Then Return Item(i)
                Next
                Return Nothing
            End Get
        End Property
    End Class

    Public Class IITPlaylist
        Inherits LibraryElement

        Friend Sub New(ByVal app As iTunesApp, ByVal element As XmlElement)
            MyBase.New(app, element)
        End Sub

        Public ReadOnly Property Kind As ITPlaylistKind
            Get
                Return EnumAttribute(Of ITPlaylistKind)("kind", "Unknown")
            End Get
        End Property

        Public ReadOnly Property playlistID As Integer
            Get
                Return CInt(Element.GetAttribute("id"))
            End Get
        End Property

        Public ReadOnly Property Tracks As IITTrackCollection
            Get
                Return New IITTrackCollection(App, Element)
            End Get
        End Property

        Public Sub AddTrack(ByVal track As IITTrack)
            Dim item As XmlElement = App.Doc.CreateElement("item")
            item.SetAttribute("track", track.Element.GetAttribute("id"))
            Element.AppendChild(item)
            App.Save()
        End Sub
    End Class

    Public Class IITLibraryPlaylist
        Inherits IITPlaylist

        Friend Sub New(ByVal app As iTunesApp, ByVal element As XmlElement)
            MyBase.New(app, element)
        End Sub
    End Class

    Public Class IITUserPlaylist
        Inherits IITPlaylist

        Friend Sub New(ByVal app As iTunesApp, ByVal element As XmlElement)
            MyBase.New(app, element)
        End Sub

        ''' <summary>The folder the playlist sits in, or Nothing.</summary>
        Public ReadOnly Property Parent As IITUserPlaylist
            Get
                Return App.Playlist(Element.GetAttribute("parent"))
            End Get
        End Property

        Public ReadOnly Property SpecialKind As ITUserPlaylistSpecialKind
            Get
                Return EnumAttribute(Of ITUserPlaylistSpecialKind)("special", "None")
            End Get
        End Property
    End Class

    Public Class IITTrackCollection
        Inherits LibraryCollection

        Friend Sub New(ByVal app As iTunesApp, ByVal playlist As XmlElement)
            MyBase.New(app, playlist, "item")
        End Sub

        Public ReadOnly Property Item(ByVal index As Integer) As IITTrack
            Get
                Return App.Track(ElementAt(index).GetAttribute("track"))
            End Get
        End Property
    End Class

    Public Class IITTrack
        Inherits LibraryElement

        Friend Sub New(ByVal app As iTunesApp, ByVal element As XmlElement)
            MyBase.New(app, element)
        End Sub

        Public ReadOnly Property Artist As String
            Get
                Return Element.GetAttribute("artist")
            End Get
        End Property

        Public ReadOnly Property Album As String
            Get
                Return Element.GetAttribute("album")
            End Get
        End Property

        Public ReadOnly Property Kind As ITTrackKind
            Get
                Return EnumAttribute(Of ITTrackKind)("kind", "Unknown")
            End Get
        End Property

        ''' <summary>The full path of the track's file, or "" when the file is not on disk.</summary>
        Public ReadOnly Property Location As String
            Get
                Dim file As String = App.FullPath(Element.GetAttribute("location"))
                If IO.File.Exists(file) Then Return file
                Return ""
            End Get
        End Property

        Public ReadOnly Property Artwork As IITArtworkCollection
            Get
                Return New IITArtworkCollection(App, Element)
            End Get
        End Property

        Public Sub AddArtworkFromFile(ByVal file As String)
            Dim bytes As String = Convert.ToBase64String(IO.File.ReadAllBytes(file))
            Element.AppendChild(App.Doc.CreateElement("artwork")).InnerText = bytes
            App.Save()
        End Sub

        ''' <summary>Removes the track from the library and from every playlist.</summary>
        Public Sub Delete()
            For Each item As XmlElement In App.Doc.SelectNodes("//item").Cast(Of XmlElement).ToArray()
                If item.GetAttribute("track") = Element.GetAttribute("id") Then item.ParentNode.RemoveChild(item)
            Next
            Element.ParentNode.RemoveChild(Element)
            App.Save()
        End Sub
    End Class

    Public Class IITArtworkCollection
        Inherits LibraryCollection

        Friend Sub New(ByVal app As iTunesApp, ByVal track As XmlElement)
            MyBase.New(app, track, "artwork")
        End Sub

        Public ReadOnly Property Item(ByVal index As Integer) As IITArtwork
            Get
                Return New IITArtwork(App, ElementAt(index))
            End Get
        End Property
    End Class

    ''' <summary>An artwork keeps its image's bytes, base64-coded, as its element's text.</summary>
    Public Class IITArtwork
        Inherits LibraryElement

        Friend Sub New(ByVal app As iTunesApp, ByVal element As XmlElement)
            MyBase.New(app, element)
        End Sub

        Public Sub SetArtworkFromFile(ByVal file As String)
            Element.InnerText = Convert.ToBase64String(IO.File.ReadAllBytes(file))
            App.Save()
        End Sub

        Public Sub SaveArtworkToFile(ByVal file As String)
            IO.File.WriteAllBytes(file, Convert.FromBase64String(Element.InnerText))
        End Sub
    End Class

End Namespace

Namespace ITDETECTORLib

    Public Interface iTunesDetector
        ReadOnly Property IsiTunesAvailable As Boolean
    End Interface

    Public Class iTunesDetectorClass
        Implements iTunesDetector

        ''' <summary>Available when the library file exists.</summary>
        Public ReadOnly Property IsiTunesAvailable As Boolean Implements iTunesDetector.IsiTunesAvailable
            Get
                Return IO.File.Exists(Environment.GetEnvironmentVariable("ITUNES_LIBRARY"))
            End Get
        End Property
    End Class

End Namespace
