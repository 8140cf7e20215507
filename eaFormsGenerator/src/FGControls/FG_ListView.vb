Option Explicit On
Option Strict On

Imports PririLia
Imports VelriNex.xeaObject
Imports eaFormslibrary
Imports eaFormslibrary.ControlProperties
Imports eaFormslibrary.support
Imports EA
Imports eaFormsGenerator.FGPanel
Imports System.Threading

Namespace FGControls
''' <summary>
''' Parallel arrays of column captions and widths. Each width is read as a number of hundredths of
''' the list's designed width, and the last caption's width is never read.
''' </summary>
Friend Class ColumnSettings
    Public Property Names() As String()
    Public Property Widths() As Integer()
    Public Sub New(ByVal pColumnNames() As String, ByVal pColumnWidths() As Integer)
        Me.Names = pColumnNames
        Me.Widths = pColumnWidths
    End Sub

End Class
''' <summary>
''' Details-view list with ID and Type columns in front of the configured columns. Its last column
''' is stretched to fill the control whenever the control resizes or the mouse is released over it.
''' </summary>
Friend Class FG_ListView
    Inherits ListView


#Region "Class properties"
    Public Property myComboListSource As String = ""

    Friend myCD As ListViewProperties
    Public Property myName As String

    ''' <summary>
    ''' Positions of the two fixed columns that initListView always adds first.
    ''' </summary>
    Friend Const IDIdx As Integer = 0
    Friend Const TypeIdx As Integer = 1
    Friend Const NameIdx As Integer = 2

    ''' <summary>
    ''' Must be assigned before initListView is called. Otherwise the null reference is caught and
    ''' logged, and the columns stop after ID and Type.
    ''' </summary>
    Friend ColumnSettings As ColumnSettings

    Friend myPanel As FG_Panel = Nothing ' used when processing the button click event

    ''' <summary>
    ''' -1 means no column has been sorted yet, so the first header click on any column sorts it
    ''' ascending.
    ''' </summary>
    Private sortColumn As Integer = -1
#End Region

    ''' <summary>
    ''' Set only when initListView has built all the columns. Until then, sizeColumns leaves the
    ''' widths alone.
    ''' </summary>
    Private initialised As Boolean = False

#Region "Class methods"
    Friend Sub dispose()
        MyBase.Dispose()
    End Sub
#End Region

    ''' <summary>
    ''' Private, so a list can only be made from a panel and its properties.
    ''' </summary>
    Private Sub New()

    End Sub
    ''' <summary>
    ''' pPanel must really be an FG_Panel. The DirectCast is outside the Try, so any other panel
    ''' type throws to the caller.
    ''' </summary>
    Friend Sub New(ByRef pPanel As Panel, pCD As ListViewProperties, pToolTip As ToolTip)
        myPanel = DirectCast(pPanel, FG_Panel)
        myCD = pCD

        Try
            MyBase.Name = myCD.name
            MyBase.BackColor = Color.FromArgb(255, pCD.BackColor)
            ForeColor = Color.FromArgb(255, pCD.ForeColor)
            Font = pCD.Font
            Location = New Point(pCD.x, pCD.y)
            AutoSize = pCD.autosize
            Enabled = pCD.enabled
            Anchor = eaFormslibrary.support.ControlSupport.setAnchorValue(pCD.anchor)
            TabIndex = pCD.taborder

            FullRowSelect = True

            'Resize the ListView as it may not have been drawn to the designer standard.

            Dim newHeight As Integer = pCD.height
            ' Enforces a minimum of 150 by 100 pixels, whatever the designer recorded.
            If newHeight < 100 Then newHeight = 100
            Dim newWidth As Integer = pCD.width
            If newWidth < 150 Then newWidth = 150
            Size = New Size(newWidth, newHeight)

            ' These handlers are process-wide. They stay attached until lv_Disposed removes them.
            Dim currentDomain As AppDomain = AppDomain.CurrentDomain

            ' Handler for unhandled exceptions.
            AddHandler currentDomain.UnhandledException, AddressOf MYExnHandler
            ' Handler for exceptions in threads.
            AddHandler System.Windows.Forms.Application.ThreadException, AddressOf MYThreadHandler

            AddHandler ColumnClick, AddressOf listViewsort
            AddHandler MouseUp, AddressOf lv_MouseUp
            AddHandler Resize, AddressOf lv_Resize
            AddHandler Disposed, AddressOf lv_Disposed

            If Not pToolTip Is Nothing Then
                pToolTip.SetToolTip(Me, myCD.tooltip)
            End If

        Catch ex As Exception
            XEALogger.reportException(ex.ToString, "")
        End Try

    End Sub

    ''' <summary>
    ''' Logs only the stack trace, at Emergency level. It does not stop the exception from ending
    ''' the process.
    ''' </summary>
    Private Sub MYExnHandler(ByVal sender As Object, ByVal e As UnhandledExceptionEventArgs)
        Dim ex As Exception = DirectCast(e.ExceptionObject, Exception)
        xeaLogger.write("UNHANDLED EXCEPTION " & ex.StackTrace, xeaLogger.XEALogLevel.Emergency, "")
    End Sub

    Private Sub MYThreadHandler(ByVal sender As Object, ByVal e As ThreadExceptionEventArgs)
        xeaLogger.write("THREAD EXCEPTUON ---!!!" & e.Exception.StackTrace, xeaLogger.XEALogLevel.Emergency, "")
    End Sub
    ''' <summary>
    ''' Clicking the same header toggles the direction, and clicking a new header restarts at
    ''' ascending. Example: column 2 gives ascending, column 2 again gives descending, then column 3
    ''' gives ascending.
    ''' </summary>
    Private Sub listViewsort(ByVal sender As Object, ByVal e As ColumnClickEventArgs)

        ' Determine whether the column is the same as the last column clicked.
        Try


            If e.Column <> sortColumn Then
                ' Set the sort column to the new column.
                sortColumn = e.Column
                ' Set the sort order to ascending by default.
                Sorting = SortOrder.Ascending
            Else
                ' Determine what the last sort order was and change it.
                Sorting = If(Sorting = SortOrder.Ascending, SortOrder.Descending, SortOrder.Ascending)
            End If

            ' Call the sort method to manually sort.
            Sort()

            ' Set the ListViewItemSorter property to a new ListViewItemComparer
            ' object. Setting this property immediately sorts the 
            ' ListView using the ListViewItemComparer object.
            ListViewItemSorter = New support.ListViewItemComparer(e.Column, Me.Sorting)
        Catch ex As Exception
            xeaLogger.reportException(" FG_ListViewHandler - Listview sort exception", ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' A mouse-up can follow a column edge being dragged, so the last column is refitted.
    ''' </summary>
    Private Sub lv_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs)
        sizeColumns()
    End Sub

    Private Sub lv_Resize(sender As Object, e As EventArgs)
        sizeColumns()
    End Sub

    ''' <summary>
    ''' Detaches the process-wide handlers. Without this, the application domain would keep calling
    ''' into the disposed control.
    ''' </summary>
    Private Sub lv_Disposed(sender As Object, e As EventArgs)
        RemoveHandler AppDomain.CurrentDomain.UnhandledException, AddressOf MYExnHandler
        RemoveHandler System.Windows.Forms.Application.ThreadException, AddressOf MYThreadHandler
    End Sub

    ''' <summary>
    ''' ID and Type widths are given in units of two hundredths of the designed width. Example:
    ''' designed width 400 makes the unit 4, so IDWidth 5 gives an 40-pixel ID column. With the
    ''' default 0, the column is hidden.
    ''' </summary>
    Friend Sub initListView(Optional IDWidth As Integer = 0, Optional TypeWidth As Integer = 0)
        Try
            'Clear out the listview
            Columns.Clear()
            Items.Clear()
            Visible = True
            ' set list up for details
            View = View.Details
            GridLines = True
            Dim totalWidth As Integer = myCD.width
            ' CInt rounds half to even, so a width of 450 gives a unit of 4, not 5.
            Dim unit As Integer = CInt(totalWidth / 100)

            'Add the columns
            Dim colHdr As ColumnHeader
            colHdr = Columns.Add("ID") : colHdr.Width = unit * 2 * IDWidth
            colHdr = Columns.Add("Type") : colHdr.Width = unit * 2 * TypeWidth

            ' With no configured names, only ID and Type exist and initialised stays False.
            If ColumnSettings.Names.Count < 1 Then
                Exit Sub
            End If

            Dim usedWidth = Columns.Item(IDIdx).Width + Columns.Item(TypeIdx).Width
            Dim nameIdx = ColumnSettings.Names.Count - 1
            ' Every configured column except the last gets unit times its width setting, and the
            ' running total is kept for the filler column.
            For cIdx = 0 To nameIdx - 1
                colHdr = Columns.Add(ColumnSettings.Names(cIdx))
                colHdr.Width = unit * ColumnSettings.Widths(cIdx)
                usedWidth += colHdr.Width
            Next
            'we do not want horizth scrollbar
            colHdr = Columns.Add(ColumnSettings.Names(nameIdx))

            ' The last column takes what is left of the actual width, which may be larger than the
            ' designed width because of the minimum size. Example: width 400 with 40 pixels
            ' already used leaves 360.
            colHdr.Width = Me.Width - usedWidth

            initialised = True
        Catch ex As Exception
            XEALogger.reportException(ex.ToString, "")
        End Try

    End Sub

    ''' <summary>
    ''' Refits only the last column, to the control width minus the sum of all the others. Example:
    ''' a width of 400 with columns of 40, 0 and 100 makes the last column 260.
    ''' </summary>
    Private Sub sizeColumns()
        Try
            If Not initialised Then
                Exit Sub
            End If

            ' With fewer than two columns there is no earlier column to measure, so nothing is
            ' changed.
            If Columns.Count < 2 Then
                Exit Sub
            End If
            Dim colCount = Columns.Count

            Dim prenw As Integer = 0
            For cIdx = 0 To colCount - 2
                prenw += Columns.Item(cIdx).Width
            Next
            Columns.Item(colCount - 1).Width = Me.Width - prenw
        Catch ex As Exception
            XEALogger.reportException(ex.ToString, "")
        End Try

    End Sub

End Class
End Namespace
