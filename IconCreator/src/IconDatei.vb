' Represents an open icon file as a list of images with an undo stack. GetImages reads the file's
' header, directory entries and image blocks and turns each block into a BitmapImage or PNGImage;
' SaveImages writes a list back with recomputed offsets. The Run methods build commands and push
' them onto the UndoManager. Remove and CreateAutoIcon write each image they take out to a
' one-image file named by its TempName and list that file in m_PersistedImages. GetImage can then
' load those images again by name, and Dispose deletes the files.
Imports System.IO
Imports Ctls

Public Class IconDatei
    Inherits Datei

    Private m_Images As IconImageList
    Private m_UndoManager As UndoManager

    ''' <summary>
    ''' Paths of the one-image files written for removed images; each path is written at most once.
    ''' </summary>
    Private m_PersistedImages As New List(Of String)

    Public ReadOnly Property Images As IconImageList
        Get
            Return m_Images
        End Get
    End Property

    Public ReadOnly Property UndoManager As UndoManager
        Get
            Return m_UndoManager
        End Get
    End Property

    ''' <summary>
    ''' An empty path starts an empty document; otherwise the file's images are loaded and sorted
    ''' with IconImageComparer.
    ''' </summary>
    Public Sub New(ByVal Pfad As String)
        MyBase.New(Pfad)
        m_Images = New IconImageList
        m_UndoManager = New UndoManager(1000)

        If Pfad <> "" Then
            Dim icons As List(Of IconImage) = GetImages(Pfad)
            m_Images.AddRange(icons.ToArray)
            m_Images.Sort(New IconImageList.IconImageComparer)
        End If
    End Sub

    ''' <summary>
    ''' Looks up an image by TempName, first among the current images, then among the persisted
    ''' files. A persisted file is read again on each call, so each call returns a new object, whose
    ''' TempName is set to Path so later lookups match it. An empty or unknown path gives Nothing.
    ''' </summary>
    Public Function GetImage(ByVal Path As String) As IconImage
        If Path = "" Then
            Return Nothing
        Else
            For Each item As IconImage In m_Images
                If item.TempName = Path Then
                    Return item
                End If
            Next

            For Each item As String In m_PersistedImages
                If item = Path Then
                    Dim img As IconImage = GetImages(Path)(0)
                    img.TempName = Path

                    Return img
                End If
            Next

            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Reads every image of an icon file. Blocks that start with neither a 40-byte info header nor
    ''' the PNG signature are skipped, so the result may hold fewer images than the header
    ''' announces.
    ''' </summary>
    Private Function GetImages(ByVal filename As String) As List(Of IconImage)
        Dim icons As New List(Of IconImage)

        Dim fs As New FileStream(filename, FileMode.Open, FileAccess.Read)
        Dim br As New BinaryReader(fs)
        Try
            'header
            Dim cnt As Integer = IconHeader.Read(br)
            ' The 6-byte header and 16 bytes per directory entry must fit in the file before any
            ' entry is read; 3 entries need 54 bytes.
            If cnt < 0 OrElse 6L + 16L * cnt > fs.Length Then
                Throw New InvalidDataException()
            End If
            Dim dirs(cnt - 1) As IconDirectory
            Dim datas As New List(Of Byte())
            'directories
            For i As Integer = 0 To cnt - 1
                dirs(i) = New IconDirectory(br)
            Next
            'imagedata
            For i As Integer = 0 To cnt - 1
                Dim resSize As Long = dirs(i).BytesInRes
                Dim resOffset As Long = dirs(i).ImageOffset
                ' Each image block must be non-empty and lie wholly inside the file; offsets and
                ' sizes are taken as Long so the sum cannot overflow.
                If resSize <= 0 OrElse resOffset < 0 OrElse resOffset + resSize > fs.Length Then
                    Throw New InvalidDataException()
                End If
                Dim mem(dirs(i).BytesInRes - 1) As Byte
                fs.Seek(dirs(i).ImageOffset, SeekOrigin.Begin)
                br.Read(mem, 0, CInt(dirs(i).BytesInRes))
                datas.Add(mem)
            Next

            For i As Integer = 0 To cnt - 1
                ' The first byte tells the format: 40 is the size field of a bitmap info header,
                ' and 137 starts a PNG signature, which the next two bytes confirm.
                Select Case datas(i)(0)
                    Case 40 'bmp
                        icons.Add(New BitmapImage(dirs(i), datas(i)))
                    Case 137 'png
                        If BitConverter.ToInt16(datas(i), 1) = 20048 Then 'Hex: 4E50 -> PN
                            icons.Add(New PNGImage(dirs(i), datas(i)))
                        End If
                End Select
            Next

        Finally
            ' Both are closed even when parsing throws.
            If br IsNot Nothing Then
                br.Close()
            End If
            If fs IsNot Nothing Then
                fs.Close()
            End If
        End Try

        Return icons
    End Function

    Public Overrides Function IsEmpty() As Boolean
        Return (m_Images.Count = 0)
    End Function

    ''' <summary>
    ''' Sorting first fixes the order of images in the saved file; the result is always True.
    ''' </summary>
    Public Overrides Function Speichern(ByVal Pfad As String) As Boolean
        m_Images.Sort(New IconImageList.IconImageComparer)

        SaveImages(Pfad, m_Images)

        Return True
    End Function

    ''' <summary>
    ''' Writes the header, then all directory entries, then all image blocks in the same order.
    ''' Offsets start after the header and the entries: with 3 images the first block is at
    ''' 6+3*16=54, and each later block follows the previous one's BytesInRes. Each image's
    ''' OriginalDirectory is updated in place with its new offset.
    ''' </summary>
    Private Sub SaveImages(ByVal fileName As String, ByVal Images As List(Of IconImage))
        Using fs As New FileStream(fileName, FileMode.Create, FileAccess.ReadWrite)
            Dim bw As New BinaryWriter(fs)

            'Header
            IconHeader.Write(bw, Images.Count)

            'directories
            Dim imageoffset As Integer = 6 + Images.Count * 16
            For Each img As IconImage In Images
                img.OriginalDirectory.ImageOffset = CUInt(imageoffset)
                img.OriginalDirectory.Write(bw)

                imageoffset = CInt(imageoffset + img.OriginalDirectory.BytesInRes)
            Next

            'imagedata
            For Each img As IconImage In Images
                bw.Write(img.OriginalImageData)
            Next
        End Using
    End Sub

    Public Function Add(ByVal Format As IconImageFormat, ByVal BaseImage As Bitmap) As IconImage
        ' Creates an image in the given format from BaseImage and appends it without sorting.
        Dim icon As IconImage = IconImage.Create(Format, BaseImage)
        m_Images.Add(icon)
        Return icon
    End Function

    Public Sub Add(ByVal Image As IconImage)
        m_Images.Add(Image)
    End Sub

    Public Sub Remove(ByVal Image As IconImage)
        m_Images.Remove(Image)

        ' The removed image is saved under its TempName only once, so GetImage can load it back
        ' later.
        If Not m_PersistedImages.Contains(Image.TempName) Then
            Dim icon As New List(Of IconImage)
            icon.Add(Image)
            SaveImages(Image.TempName, icon)
            m_PersistedImages.Add(Image.TempName)
        End If
    End Sub


    ''' <summary>
    ''' BaseImage is the first current image whose CompareTo against Zielformat returns 0, or
    ''' Nothing. An empty NewImagePath pushes a clone of the selected item. Otherwise the file is
    ''' opened once as an Image to check that it loads, and if that throws, no command is pushed.
    ''' </summary>
    Public Sub RunCreateNew(ByVal Zielformat As IconImageFormat, ByVal NewImagePath As String)
        Dim BaseImage As IconImage = Nothing

        For Each img As IconImage In m_Images
            If img.CompareTo(Zielformat) = 0 Then
                BaseImage = img
                Exit For
            End If
        Next

        If NewImagePath = "" Then
            Dim cmd As New CreateImageCloneCommand(Me, BaseImage, Zielformat, m_Images.SelectedItem)
            m_UndoManager.Push(cmd)
        Else
            Try
                Dim img As Image = Image.FromFile(NewImagePath)
                img.Dispose()
                Dim cmd As New CreateNewImageCommand(Me, BaseImage, Zielformat, NewImagePath)
                m_UndoManager.Push(cmd)
            Catch ex As Exception

            End Try
        End If
    End Sub


    Public Sub RunRemove()
        ' Needs a selected item; only its TempName is handed to the command.
        Dim cmd As New RemoveImageCommand(Me, m_Images.SelectedItem.TempName)
        m_UndoManager.Push(cmd)
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)

        ' Deletes the persisted one-image files when the document is disposed.
        For Each f As String In m_PersistedImages
            If IO.File.Exists(f) Then
                IO.File.Delete(f)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Replaces all images with ones made from the picture at Path. Old images are removed from the
    ''' last index down, each persisted as in Remove; reversing RemovedImages then lists them in
    ''' their original order. New images follow PreferredFormats, their TempNames are recorded, and
    ''' the first image is selected.
    ''' </summary>
    Friend Function CreateAutoIcon(ByVal Path As String) As AutoIconInfo
        Dim result As New AutoIconInfo

        'AutoDelete Images

        For i As Integer = m_Images.Count - 1 To 0 Step -1
            Dim img As IconImage = m_Images(i)
            result.RemovedImages.Add(img.TempName)
            m_Images.Remove(img)

            If Not m_PersistedImages.Contains(img.TempName) Then
                Dim icon As New List(Of IconImage)
                icon.Add(img)
                SaveImages(img.TempName, icon)
                m_PersistedImages.Add(img.TempName)
            End If
        Next
        result.RemovedImages.Reverse()

        'Create Images
        Dim BaseImage As Bitmap
        BaseImage = CType(Image.FromFile(Path), Bitmap)

        For Each f As IconImageFormat In PreferredFormats()
            result.CreatedImages.Add(Add(f, BaseImage).TempName)
        Next
        BaseImage.Dispose()

        m_Images.SelectedIndex = 0

        Return result
    End Function

    Friend Class AutoIconInfo
        Public CreatedImages As New List(Of String)
        Public RemovedImages As New List(Of String)
    End Class

    ''' <summary>
    ''' Nine formats: sizes 48, 32 and 16, each at 32, 8 and 4 bits per pixel, largest and deepest
    ''' first.
    ''' </summary>
    Private Function PreferredFormats() As List(Of IconImageFormat)
        Dim result As New List(Of IconImageFormat)

        result.Add(New IconImageFormat(48, 48, 32, False))
        result.Add(New IconImageFormat(48, 48, 8, False))
        result.Add(New IconImageFormat(48, 48, 4, False))

        result.Add(New IconImageFormat(32, 32, 32, False))
        result.Add(New IconImageFormat(32, 32, 8, False))
        result.Add(New IconImageFormat(32, 32, 4, False))

        result.Add(New IconImageFormat(16, 16, 32, False))
        result.Add(New IconImageFormat(16, 16, 8, False))
        result.Add(New IconImageFormat(16, 16, 4, False))

        Return result
    End Function

    Public Sub RunCreateAutoIcon(ByVal Path As String)
        Dim cmd As New CreateAutoIconCommand(Me, Path)
        m_UndoManager.Push(cmd)
    End Sub
End Class
