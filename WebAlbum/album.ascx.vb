Imports System.IO
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

''' <summary>
''' Shows the thumbnails of one album folder as a grid of rows by columns, split into numbered pages
''' chosen from drop-down lists; the grid is built fresh on each request and added to PH1.
''' </summary>
Public Class album
    Inherits System.Web.UI.UserControl

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Fills the lists only on the first request, in this order: rows and columns first because the
    ''' page count reads their selections, then the page list, and the grid last because it reads
    ''' the selected page.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        If Not Page.IsPostBack Then
            NapolniAlbums()
            NapolniRows()
            NapolniColumns()
            NapolniPage(ReadTotalFiles())
            InitializeAlbumView()
        End If
    End Sub
    ''' <summary>
    ''' Counts as thumbnails the .jpg files in the selected album folder whose names contain "thu";
    ''' with no album selected it returns 0, which makes the grid draw nothing.
    ''' </summary>
    Private Function ReadTotalFiles() As Integer

        If Me.ddlAlbum.SelectedIndex = -1 Then Return 0
        Dim arrFiles() As String = Directory.GetFiles(Me.ddlAlbum.SelectedItem.Value, "*thu*.jpg")
        Return arrFiles.Length

    End Function
    Private Sub NapolniAlbums()
        ' Each matching folder under the application's physical path becomes one item, its name
        ' shown as text and its full path kept as value; the value is what the file counts read
        ' from disk, while the text is used to build image URLs.
        Dim arrAlbums() As String = Directory.GetDirectories(Request.PhysicalApplicationPath, "albums\")
        Dim strAlbum As String
        Dim liItem As ListItem
        Dim objDirInfo As DirectoryInfo

        For Each strAlbum In arrAlbums
            objDirInfo = New DirectoryInfo(strAlbum)
            liItem = New ListItem
            liItem.Text = objDirInfo.Name
            liItem.Value = objDirInfo.FullName
            Me.ddlAlbum.Items.Add(liItem)
        Next
    End Sub
    Private Sub NapolniRows()
        Me.ddlRows.Items.Add("1")
        Me.ddlRows.Items.Add("2")
        Me.ddlRows.Items.Add("3")
        Me.ddlRows.Items.Add("4")
        Me.ddlRows.Items.Add("5")
        Me.ddlRows.Items.Add("6")
        ' Starts on the last item, 6 rows, and the column list below likewise starts on 6, so a
        ' page holds 36 thumbnails until the user changes either list.
        Me.ddlRows.SelectedIndex = Me.ddlRows.Items.Count - 1
    End Sub
    Private Sub NapolniColumns()
        Me.ddlColumns.Items.Add("1")
        Me.ddlColumns.Items.Add("2")
        Me.ddlColumns.Items.Add("3")
        Me.ddlColumns.Items.Add("4")
        Me.ddlColumns.Items.Add("5")
        Me.ddlColumns.Items.Add("6")
        Me.ddlColumns.SelectedIndex = Me.ddlColumns.Items.Count - 1
    End Sub
    ''' <summary>
    ''' Builds the page list as the page count rounded up: with 80 thumbnails at 6 by 6, 80 Mod 36
    ''' is 8, so 80 \ 36 + 1 gives pages 1 to 3; with 0 thumbnails the list stays empty.
    ''' </summary>
    Private Sub NapolniPage(ByVal intTotalIn As Integer)
        Dim intPage As Integer
        Dim intStep As Integer
        Dim intTotalPage As Integer

        intStep = CDbl(Me.ddlRows.SelectedItem.Text) * CDbl(Me.ddlColumns.SelectedItem.Text)

        ' Clearing drops the old selection, so after any change of album, rows or columns the view
        ' starts again at page 1.
        Me.ddlPage.Items.Clear()
        If intTotalIn Mod intStep = 0 Then
            intTotalPage = intTotalIn \ intStep
            For intPage = 1 To intTotalPage Step 1
                Me.ddlPage.Items.Add(intPage)
            Next
        Else
            intTotalPage = (intTotalIn \ intStep) + 1
            For intPage = 1 To intTotalPage Step 1
                Me.ddlPage.Items.Add(intPage)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Album, rows and columns each change the number of pages, so their handlers rebuild the page
    ''' list before redrawing; a page change only redraws.
    ''' </summary>
    Private Sub ddlAlbum_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlAlbum.SelectedIndexChanged
        NapolniPage(ReadTotalFiles())
        InitializeAlbumView()
    End Sub
    Private Sub ddlColumns_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlColumns.SelectedIndexChanged
        NapolniPage(ReadTotalFiles())
        InitializeAlbumView()
    End Sub
    Private Sub ddlRows_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlRows.SelectedIndexChanged
        NapolniPage(ReadTotalFiles())
        InitializeAlbumView()
    End Sub
    Private Sub ddlPage_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlPage.SelectedIndexChanged
        InitializeAlbumView()
    End Sub
    Private Sub GetAlbum(ByVal strAlbumIn As String)
        Dim intIdx As Integer

        For intIdx = 0 To Me.ddlAlbum.Items.Count - 1
            If UCase(Me.ddlAlbum.Items(intIdx).Text) Like UCase(strAlbumIn) & "*" Then
                Me.ddlAlbum.SelectedIndex = intIdx
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Steps one page back unless already on the first, then redraws; the forward handler below
    ''' does the same up to the last page.
    ''' </summary>
    Private Sub ibtnBack_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ibtnBack.Click
        If Me.ddlPage.SelectedIndex > 0 Then
            Me.ddlPage.SelectedIndex -= 1
        End If

        InitializeAlbumView()
    End Sub
    Private Sub ibtnForward_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ibtnForward.Click
        If Me.ddlPage.SelectedIndex <> Me.ddlPage.Items.Count - 1 Then
            Me.ddlPage.SelectedIndex += 1
        End If

        InitializeAlbumView()
    End Sub
    Private Sub InitializeAlbumView()
        Dim intPage As Integer, intColIdx As Integer, intRowIdx As Integer
        Dim intPageSize As Integer, intTotalRows As Integer, intTotalCols As Integer, intPicIdx As Integer
        Dim intLoopStartIdx As Integer, intLoopEndIdx As Integer, intTotalFiles As Integer
        Dim strThuPath As String, strImgPath As String
        Dim arrFiles() As String, objFileInfo As FileInfo

        ' Stops before the page list is read when there are no thumbnails, since that list is then
        ' empty and has no selected item.
        intTotalFiles = ReadTotalFiles()
        If intTotalFiles = 0 Then Exit Sub

        intTotalRows = CType(Me.ddlRows.SelectedItem.Text, Integer)
        intTotalCols = CType(Me.ddlColumns.SelectedItem.Text, Integer)

        ' Create Table Control
        Dim objTable As HtmlTable
        Dim objRow As HtmlTableRow
        Dim objCell As HtmlTableCell

        objTable = New HtmlTable
        objTable.Width = "100%"

        ' Creates every cell of the rows-by-columns grid up front, so a last page with fewer
        ' thumbnails leaves its trailing cells empty.
        For intRowIdx = 0 To intTotalRows - 1 Step 1
            objRow = New HtmlTableRow()
            For intColIdx = 0 To intTotalCols - 1 Step 1
                objCell = New HtmlTableCell()

                objCell.Align = "Center"
                objRow.Cells.Add(objCell)
            Next

            objTable.Rows.Add(objRow)
        Next

        intPageSize = CDbl(Me.ddlRows.SelectedItem.Text) * CDbl(Me.ddlColumns.SelectedItem.Text)
        intPage = CType(Me.ddlPage.SelectedItem.Text, Integer)
        intRowIdx = 0
        intColIdx = 0
        ' Picks the 1-based file range for the page: with 80 files and 36 per page, page 2 covers
        ' 37 to 72, while page 3 would run to 108 and is cut to 73 to 80.
        If (intPage * intPageSize) <= intTotalFiles Then
            intLoopStartIdx = ((intPage - 1) * intPageSize) + 1
            intLoopEndIdx = intPage * intPageSize
        Else
            intLoopStartIdx = ((intPage - 1) * intPageSize) + 1
            intLoopEndIdx = intTotalFiles
        End If

        ' Reads the same file list that ReadTotalFiles counted, so the 1-based range above indexes
        ' it after subtracting 1.
        arrFiles = Directory.GetFiles(Me.ddlAlbum.SelectedItem.Value, "*thu*.jpg")
        For intPicIdx = intLoopStartIdx To intLoopEndIdx Step 1
            objFileInfo = New FileInfo(arrFiles(intPicIdx - 1))
            strThuPath = "albums/" & Me.ddlAlbum.SelectedItem.Text & "/" & objFileInfo.Name
            ' The full image is named like the thumbnail with "thu" replaced by "img" in the
            ' lower-cased name, so Pic_THU1.jpg links to pic_img1.jpg; only this image path has
            ' its spaces written as %20 for the ShowImage script call.
            strImgPath = "albums/" & Me.ddlAlbum.SelectedItem.Text & "/" & Replace(LCase(objFileInfo.Name), "thu", "img")
            objTable.Rows(intRowIdx).Cells(intColIdx).Controls.Add(New LiteralControl("<A HREF=javascript:ShowImage('" & _
                                                                                       Replace(strImgPath, " ", "%20") & "')><IMG SRC='" & _
                                                                                       strThuPath & "' BORDER=0></A>"))
            ' Fills the grid left to right, moving to the next row after the last column.
            intColIdx += 1
            If intColIdx = intTotalCols Then
                intColIdx = 0
                intRowIdx += 1
            End If
        Next

        ' Controls added in code are not rebuilt on postback, which is why each handler calls this
        ' method again to redraw the grid.
        Me.PH1.Controls.Add(objTable)
    End Sub

End Class
