''' <summary>
''' Shows every entry of lstSubtitle as one row of SubtitleListView, with its text, cue times,
''' alignment, row, outline and Z depth, and lets the user edit, delete, retime, realign and
''' reposition the selected rows. LoadQuickView rebuilds the whole list from lstSubtitle after any
''' change that alters many rows or the row count. The alignment, outline and row menu handlers
''' instead change the matching lstSubtitle entry and only the affected cell. Z depths come from
''' per-frame offset ranges in a separate subtitle file, and conflicts are written to a text report
''' that is then opened.
''' </summary>
Public Class frmQuickView
  ''' <summary>
  ''' Subitem indexes into each list row; index 0 is the 1-based subtitle number, so these must
  ''' follow the order in which LoadQuickView adds subitems.
  ''' </summary>
  Private Const LV_TEXT As Integer = 1
  Private Const LV_TIMEIN As Integer = 2
  Private Const LV_TIMEOUT As Integer = 3
  Private Const LV_HALIGN As Integer = 4
  Private Const LV_ROW As Integer = 5
  Private Const LV_OUTLINE As Integer = 6
  Private Const LV_ZPOS As Integer = 7

  Private Sub frmQuickView_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
    ' Ctrl+A anywhere on the form selects every row, the same as the Select All menu item.
    If e.KeyCode = Keys.A And e.Control = True Then
      SelectAll()
    End If
  End Sub

  Private Sub frmQuickView_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    LoadQuickView()
  End Sub

  Private Sub LoadQuickView()

    ' Clears and refills the list so that list index i always matches lstSubtitle index i, which
    ' every handler below relies on.
    SubtitleListView.Items.Clear()
    SubtitleListView.BeginUpdate()

    Dim strText As String = ""
    Dim strOutline As String = ""
    Dim intNumLines As Integer
    Dim i As Integer

    For i = 0 To lstSubtitle.Count - 1

      SubtitleListView.Items.Add(i + 1)

      ' Counts CR characters, so this is the number of line breaks rather than lines: "A" & vbCrLf
      ' & "B" splits into 2 parts, giving 1.
      intNumLines = lstSubtitle(i).Text.Split(Chr(13)).Length - 1
      ' Line breaks are shown as ¶ so that a multi-line subtitle fits in one cell.
      strText = Replace(lstSubtitle(i).Text, Chr(13) & Chr(10), "¶")

      SubtitleListView.Items(i).SubItems.Add(strText)
      SubtitleListView.Items(i).SubItems.Add(FormatCues(lstSubtitle(i).timeIn))
      SubtitleListView.Items(i).SubItems.Add(FormatCues(lstSubtitle(i).timeOut))
      SubtitleListView.Items(i).SubItems.Add(AlignmentToString(lstSubtitle(i).HAlign))
      SubtitleListView.Items(i).SubItems.Add(RowCodeReadable(lstSubtitle(i).Row, intNumLines))

      ' Outline codes &H80 to &H85 map to names; any other value is shown as "None", the same as
      ' &H80.
      Select Case lstSubtitle(i).Outline
        Case &H80 : strOutline = "None"
        Case &H81 : strOutline = "Unboxed outline"
        Case &H82 : strOutline = "Boxed outline"
        Case &H83 : strOutline = "Ghost boxed outline"
        Case &H84 : strOutline = "Stripe outline"
        Case &H85 : strOutline = "Ghost stripe outline"
        Case Else : strOutline = "None"
      End Select

      SubtitleListView.Items(i).SubItems.Add(strOutline)
      SubtitleListView.Items(i).SubItems.Add(lstSubtitle(i).ZDepth)

    Next

    SubtitleListView.EndUpdate()

  End Sub

  ''' <summary>
  ''' With rowLocation 11, a two-line text and rowCode 3 gives |3 - 11| - (2 - 1) = 7.
  ''' </summary>
  Private Function GetRowNumber(ByVal text As String, ByVal rowCode As Integer) As Integer

    Dim rowNumber As Integer
    Dim numberOfLines As Integer
    Dim rowLocation As Integer

    numberOfLines = GetNumberOfLines(text)

    rowLocation = 11
    rowNumber = Math.Abs(rowCode - rowLocation) - (numberOfLines - 1)

    Return rowNumber

  End Function
  ''' <summary>
  ''' Returns whatever ParseString reports after splitting the text on Chr(182); parseArr is only a
  ''' scratch buffer.
  ''' </summary>
  Private Function GetNumberOfLines(ByVal text As String) As Integer

    Dim parseArr(0) As String
    Dim numberOfLines As Integer

    numberOfLines = ParseString(parseArr, text, Chr(182))
    Return numberOfLines

  End Function

  Private Sub SubtitleListView_DoubleClick( _
      ByVal sender As Object, ByVal e As System.EventArgs) _
  Handles SubtitleListView.DoubleClick, EditToolStripMenuItem.Click
    EditSubtitle()
  End Sub

  Private Sub SubtitleListView_KeyDown( _
      ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
  Handles SubtitleListView.KeyDown
    If e.KeyCode = Keys.Enter Then EditSubtitle()
  End Sub


  ''' <summary>
  ''' Acts only when exactly one row is selected; with none or several selected it silently does
  ''' nothing.
  ''' </summary>
  Private Sub EditSubtitle()

    Dim selectedIndex As Integer

    If SubtitleListView.SelectedIndices.Count < 1 Then Exit Sub        'nothing is selected
    If SubtitleListView.SelectedIndices.Count > 1 Then Exit Sub        'more than one item is selected

    selectedIndex = SubtitleListView.SelectedIndices(0)

    frmEditQuickView.txtSubtitle.Text = lstSubtitle(selectedIndex).Text
    frmEditQuickView.CueIn.Text = lstSubtitle(selectedIndex).timeIn
    frmEditQuickView.CueOut.Text = lstSubtitle(selectedIndex).timeOut

    ' The subtitle changes only when the dialog returns OK; Cancel leaves lstSubtitle and the list
    ' as they were.
    If frmEditQuickView.ShowDialog() = Windows.Forms.DialogResult.OK Then
      lstSubtitle(selectedIndex).Text = frmEditQuickView.txtSubtitle.Text
      lstSubtitle(selectedIndex).timeIn = frmEditQuickView.CueIn.Text
      lstSubtitle(selectedIndex).timeOut = frmEditQuickView.CueOut.Text
      LoadQuickView()
    End If

    ' Disposing the default form instance makes the next edit start with a fresh dialog.
    frmEditQuickView.Dispose()

  End Sub

  Private Sub mnuSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSelectAll.Click
    SelectAll()
  End Sub

  Private Sub SelectAll()

    Dim lv As ListViewItem

    For Each lv In SubtitleListView.Items
      lv.Selected = True
    Next

  End Sub

  Private Sub LeftToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LeftToolStripMenuItem.Click

    Dim index As Integer
    ' Each selected subtitle gets the same code, and only the alignment cell is rewritten, so no
    ' full reload is needed.
    For Each index In SubtitleListView.SelectedIndices
      lstSubtitle(index).HAlign = 0
      SubtitleListView.Items(index).SubItems(LV_HALIGN).Text = "Left"
    Next

  End Sub

  Private Sub RightToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RightToolStripMenuItem.Click

    Dim index As Integer
    For Each index In SubtitleListView.SelectedIndices
      lstSubtitle(index).HAlign = 1
      SubtitleListView.Items(index).SubItems(LV_HALIGN).Text = "Right"
    Next

  End Sub

  Private Sub CentreToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CentreToolStripMenuItem.Click

    Dim index As Integer
    For Each index In SubtitleListView.SelectedIndices
      lstSubtitle(index).HAlign = 2
      SubtitleListView.Items(index).SubItems(LV_HALIGN).Text = "Centre"
    Next

  End Sub

  Private Sub NoneToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NoneToolStripMenuItem.Click

    Dim index As Integer
    For Each index In SubtitleListView.SelectedIndices
      ' Outline codes here match the names LoadQuickView gives them, so a later reload shows the
      ' same text.
      lstSubtitle(index).Outline = &H80
      SubtitleListView.Items(index).SubItems(LV_OUTLINE).Text = "None"
    Next

  End Sub

  Private Sub BoxedToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BoxedToolStripMenuItem.Click

    Dim index As Integer
    For Each index In SubtitleListView.SelectedIndices
      lstSubtitle(index).Outline = &H82
      SubtitleListView.Items(index).SubItems(LV_OUTLINE).Text = "Boxed outline"
    Next

  End Sub

  Private Sub GhostBoxToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GhostBoxToolStripMenuItem.Click

    Dim index As Integer
    For Each index In SubtitleListView.SelectedIndices
      lstSubtitle(index).Outline = &H83
      SubtitleListView.Items(index).SubItems(LV_OUTLINE).Text = "Ghost boxed outline"
    Next

  End Sub

  Private Sub StripeOutlineToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StripeOutlineToolStripMenuItem.Click

    Dim index As Integer
    For Each index In SubtitleListView.SelectedIndices
      lstSubtitle(index).Outline = &H84
      SubtitleListView.Items(index).SubItems(LV_OUTLINE).Text = "Stripe outline"
    Next

  End Sub

  Private Sub GhostStripeOutlineToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GhostStripeOutlineToolStripMenuItem.Click

    Dim index As Integer
    For Each index In SubtitleListView.SelectedIndices
      lstSubtitle(index).Outline = &H85
      SubtitleListView.Items(index).SubItems(LV_OUTLINE).Text = "Ghost stripe outline"
    Next

  End Sub

  Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteToolStripMenuItem.Click

    ' An empty selection gives a zero-length array, so the loop does not run and only the reload
    ' happens.
    Dim indices(SubtitleListView.SelectedIndices.Count - 1) As Integer
    Dim index As Integer
    SubtitleListView.SelectedIndices.CopyTo(indices, 0)
    ' Deletes from the highest index down so that earlier removals do not shift later ones: with
    ' rows 2 and 5 selected, removing 2 first would move row 5 to 4.
    For index = UBound(indices) To 0 Step -1
      DeleteSubtitle(indices(index))
    Next

    LoadQuickView()

  End Sub

  Private Sub DeleteSubtitle(ByVal Index As Integer)
    Try
      SubtitleListView.Items.RemoveAt(Index)
      ' The last remaining subtitle is never removed from lstSubtitle, so the reload that follows
      ' shows it again even though its list row was removed; any exception is swallowed.
      If lstSubtitle.Count > 1 Then
        lstSubtitle.RemoveAt(Index)
      End If
    Catch ex As Exception

    End Try

  End Sub

  Private Sub mnuOffsetCues_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOffsetCues.Click

    Dim subCount As Integer = lstSubtitle.Count
    Dim intFrame As Integer
    Dim aStartFrame, aEndFrame As Integer
    Dim frOff As Integer
    Dim i As Integer
    Dim frCueIn, frCueOut As String

    ' Both combo boxes list zero-based subtitle indexes, and by default they cover the whole list.
    For i = 0 To subCount - 1
      frmOffset.cboStart.Items.Add(i)
      frmOffset.cboEnd.Items.Add(i)
    Next

    frmOffset.cboStart.SelectedIndex = 0
    frmOffset.cboEnd.SelectedIndex = lstSubtitle.Count - 1

    If frmOffset.ShowDialog() = Windows.Forms.DialogResult.OK Then

      intFrame = CalculateFrames(frmOffset.CueIn.Text)
      aStartFrame = frmOffset.cboStart.SelectedIndex
      aEndFrame = CalculateFrames(lstSubtitle.Item(aStartFrame).timeIn)
      ' frOff is the start subtitle's cue-in frame minus the entered frame, so subtracting it
      ' moves that subtitle to the entered time and shifts the rest by the same amount: cue-in
      ' 1000, entered 900, frOff 100, so a subtitle at 1200 moves to 1100.
      frOff = aEndFrame - intFrame

      ' If the end index is below the start index, the loop does not run and nothing is shifted.
      For i = frmOffset.cboStart.SelectedIndex To frmOffset.cboEnd.SelectedIndex
        frCueIn = lstSubtitle(i).timeIn
        lstSubtitle(i).timeIn = CalculateSMPTE(CalculateFrames(frCueIn) - frOff, False, False)
        frCueOut = lstSubtitle(i).timeOut
        lstSubtitle(i).timeOut = CalculateSMPTE(CalculateFrames(frCueOut) - frOff, False, False)
      Next

      LoadQuickView()

    End If

    ' Disposing here means the next open starts with empty combo lists instead of adding a second
    ' set of indexes.
    frmOffset.Dispose()

  End Sub

  Private Sub mnuLoadZPositionRanges_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuLoadZPositionRanges.Click
    LoadZPositionRanges()
    LoadQuickView()
  End Sub

  Private Sub LoadZPositionRanges()

    Dim ofdZDepthFile As New System.Windows.Forms.OpenFileDialog

    Dim ZRangeOut() As Integer
    Dim ZOffset() As Single
    Dim ZRangeIn() As Integer

    With ofdZDepthFile
      .Title = "Load Z Depth Ranges"
      .Filter = "Spot 5 subtitle file (*.spt)|*.spt"
      .FileName = ""
      .FilterIndex = My.Settings.LastSubtitleFileFilterIndex
    End With

    If ofdZDepthFile.ShowDialog() = Windows.Forms.DialogResult.OK Then
      ' The three arrays are read below as parallel lists: range start frame, range end frame and
      ' the offset for that range.
      GetSpotFileZDepths(ofdZDepthFile.FileName, ZRangeIn, ZRangeOut, ZOffset)
      ProcessOffsetRanges(ZRangeIn, ZRangeOut, ZOffset)
    End If

  End Sub

  Private Sub ProcessOffsetRanges(ByVal RangeIn() As Integer, ByVal RangeOut() As Integer, ByVal RangeOffset() As Single)

    Dim UBRange As Integer = UBound(RangeOffset)
    ' The per-frame table runs only to the end frame of the last range.
    Dim lastFrame As Integer = RangeOut(UBRange)
    Dim RealOffset(lastFrame) As String
    Dim counter As Integer
    Dim prevOffset As String
    Dim i As Integer

    'Build up array holding offset value for each frame
    For i = 0 To UBRange
      ' Later ranges overwrite earlier ones where they overlap.
      For counter = RangeIn(i) To RangeOut(i)
        RealOffset(counter) = RangeOffset(i)
      Next
    Next

    ' Seeding frame 0 gives the forward fill a starting value when the first range does not begin
    ' at frame 0.
    If RealOffset(0) = "" Then RealOffset(0) = RangeOffset(0)

    ' Frames in gaps between ranges take the offset of the nearest earlier frame: with ranges 0-9
    ' set to 2 and 20-30 set to 5, frames 10-19 get 2.
    For i = 0 To lastFrame
      If Not RealOffset(i) = "" Then
        prevOffset = RealOffset(i)
      Else
        RealOffset(i) = prevOffset
      End If
    Next

    'We now have an array with each value for each frame

    'Iterate through each subtitle; for each frame calc value and check to see if item already exists in the list

    Dim cmbOffsets As New ListBox
    Dim inFrame As Integer
    Dim outFrame As Integer
    Dim errstr As String
    Dim intErrCount As Integer
    Dim strError() As String
    Dim getMore As Boolean

    For i = 0 To lstSubtitle.Count - 1

      ' The ListBox is used only as a list of distinct values and is never shown.
      cmbOffsets.Items.Clear()

      inFrame = CalculateFrames(lstSubtitle(i).timeIn)
      outFrame = CalculateFrames(lstSubtitle(i).timeOut)

      'Check to see if screen is beyond last screen 
      If inFrame > lastFrame Then Exit For

      ' Frames past the last range keep its offset, which RealOffset(lastFrame) already holds.
      For counter = inFrame To Math.Min(outFrame, lastFrame)
        If Not ComboItemExists(RealOffset(counter), cmbOffsets) Then
          cmbOffsets.Items.Add(RealOffset(counter))
        End If
      Next

      ' The subtitle takes the offset found at its cue-in frame, which is the first value added.
      lstSubtitle(i).zDepth = cmbOffsets.Items(0)

      ' A subtitle whose frames span more than one offset is recorded as "Subtitle n -->" followed
      ' by each distinct value, but it still keeps the first one.
      If cmbOffsets.Items.Count > 1 Then
        errstr = "Subtitle " & i + 1 & " -->"
        For counter = 0 To cmbOffsets.Items.Count - 1
          errstr = errstr & "  " & cmbOffsets.Items(counter)
        Next
        getMore = True
        ReDim Preserve strError(intErrCount)
        strError(intErrCount) = errstr
        intErrCount = intErrCount + 1
        errstr = ""
      End If

    Next

    If getMore Then
      If MsgBox("Some subtitles have conflicting offset values." & vbNewLine & "Click OK to see a list of these subtitles.", MsgBoxStyle.Information + MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
        ' The report overwrites xoffsets.txt in the program folder and is opened with the shell's
        ' default handler for .txt files.
        Dim strLogFileName As String = My.Application.Info.DirectoryPath & "\xoffsets.txt"
        Dim sw As New System.IO.StreamWriter(strLogFileName)
        For counter = 0 To UBound(strError)
          sw.WriteLine(strError(counter))
        Next
        sw.Flush()
        sw.Close()
        sw = Nothing
        System.Diagnostics.Process.Start(strLogFileName)
      End If

    Else
      MsgBox("Offsets have been loaded. No conflicting values were found.", MsgBoxStyle.Information)
    End If

  End Sub

  Private Sub mnuRow1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                Handles mnuRow1.Click, mnuRow2.Click, mnuRow3.Click, mnuRow4.Click, _
                        mnuRow5.Click, mnuRow6.Click, mnuRow7.Click, mnuRow8.Click, mnuRow9.Click, mnuRow10.Click, mnuRow11.Click

    Dim rowIndex As Integer
    Dim rowCode As Integer
    Dim numLines As Integer
    Dim rowPosition As Integer

    ' The menu item's name picks the row code, from 1 for mnuRow1 to 11 for mnuRow11.
    If CType(sender, ToolStripMenuItem).Name = "mnuRow1" Then rowCode = 1
    If CType(sender, ToolStripMenuItem).Name = "mnuRow2" Then rowCode = 2
    If CType(sender, ToolStripMenuItem).Name = "mnuRow3" Then rowCode = 3
    If CType(sender, ToolStripMenuItem).Name = "mnuRow4" Then rowCode = 4
    If CType(sender, ToolStripMenuItem).Name = "mnuRow5" Then rowCode = 5
    If CType(sender, ToolStripMenuItem).Name = "mnuRow6" Then rowCode = 6
    If CType(sender, ToolStripMenuItem).Name = "mnuRow7" Then rowCode = 7
    If CType(sender, ToolStripMenuItem).Name = "mnuRow8" Then rowCode = 8
    If CType(sender, ToolStripMenuItem).Name = "mnuRow9" Then rowCode = 9
    If CType(sender, ToolStripMenuItem).Name = "mnuRow10" Then rowCode = 10
    If CType(sender, ToolStripMenuItem).Name = "mnuRow11" Then rowCode = 11

    For Each rowIndex In SubtitleListView.SelectedIndices
      numLines = lstSubtitle(rowIndex).Text.Split(Chr(13)).Length - 1
      ' The stored Row is the distance from MAX_LINES minus the number of line breaks, and it is
      ' clamped at 0. A two-line subtitle set to row code 3 stores |3 - MAX_LINES| - 1.
      rowPosition = Math.Abs(rowCode - MAX_LINES) - numLines
      If rowPosition < 0 Then rowPosition = 0
      lstSubtitle(rowIndex).Row = rowPosition
      ' The cell shows the chosen row code rather than the stored Row value.
      SubtitleListView.Items(rowIndex).SubItems(LV_ROW).Text = rowCode.ToString
    Next

  End Sub

End Class
