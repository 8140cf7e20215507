Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports eaFormslibrary
Imports eaFormslibrary.ControlProperties
Imports eaFormslibrary.FormDefinitions
Imports eaFormslibrary.FormStore

''' <summary>Opens the designer on a fresh designer file and works its windows as a user would.</summary>
Friend Module UI
    Friend Dir As String
    ''' <summary>Holds the folders of one run; the next run removes it.</summary>
    Private ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "eaFormsDesigner.Tests")

    ''' <summary>A new temporary folder holding the designer file with pFDs, the run-time file name and a model.</summary>
    Friend Function OpenDesigner(ParamArray pFDs As FormDefinition()) As Form
        CloseAll()
        If Dir Is Nothing AndAlso Directory.Exists(Root) Then Directory.Delete(Root, True)
        Dir = Path.Combine(Root, Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(Dir)
        EFCP.DesignerFSFilename = StoreFile("d.xml", pFDs)
        EFCP.RTFSFilename = Path.Combine(Dir, "rt.xml")
        EFCP.RTFS = New FS_FormStore(eaFormsOperatingModes.Modes.RunTime)
        Dim d As Form = eaFormsDesigner.FormDesigner.OpenFormDesigner(EA.StandInRepository.Open(Path.Combine(Dir, "m.sqlite")))
        d.Show()
        Pump()
        Return d
    End Function

    ''' <summary>Closes the windows a test left open; the builder switched tracing on, so it goes off again.</summary>
    Friend Sub CloseAll()
        For Each f In Application.OpenForms.Cast(Of Form).ToList
            f.Close()
        Next
        PririLia.xeaLogger.TracingOn = False
        Pending.Clear()
        Pump()
    End Sub

    ''' <summary>Writes pFDs as a designer file in Dir through the library's store.</summary>
    Friend Function StoreFile(pName As String, ParamArray pFDs As FormDefinition()) As String
        Dim s As New FS_FormStore(eaFormsOperatingModes.Modes.Designer)
        For Each fd In pFDs
            s.AddNewFD(fd)
        Next
        Return s.SaveFormStore(Path.Combine(Dir, pName), "", True, False)
    End Function

    Friend Function NewFD(pName As String, Optional pActive As Boolean = False, Optional pType As String = "Class",
                          Optional pConnector As Boolean = False) As FormDefinition
        Dim fd As New FormDefinition With {.Name = pName, .FormEAItemType = pType, .MDG = "EA Core Elements"}
        fd.createBasicElementForm()
        If pConnector Then fd.EAFormType = VelriNex.xeaObject.xeaObjectType.eaFormConnector
        fd.isActive = pActive
        Return fd
    End Function

    Friend Function Lbl(pID As Integer, pX As Integer, pY As Integer) As LabelProperties
        Return New LabelProperties With {.ControlID = pID, .name = "lb" & pID, .x = pX, .y = pY, .width = 60, .height = 20}
    End Function

    Friend Sub Pump(Optional pTimes As Integer = 10)
        For i = 1 To pTimes
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Next
    End Sub

    Friend Function Find(Of T As Control)(pRoot As Control, pName As String) As T
        Return CType(pRoot.Controls.Find(pName, True)(0), T)
    End Function

    Friend Sub Click(pRoot As Control, pButton As String)
        Find(Of Button)(pRoot, pButton).PerformClick()
        Pump()
    End Sub

    Friend Function OpenForm(pTypeName As String) As Form
        Return Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.GetType.Name = pTypeName AndAlso f.Visible)
    End Function

    ''' <summary>
    ''' Answers the next modal window of type pTypeName with pAct. A background thread asks the UI
    ''' thread every 50 ms (BeginInvoke also runs inside modal loops); answers are taken in order, and
    ''' one may open another dialog that the next answer takes.
    ''' </summary>
    Friend Sub Answer(pTypeName As String, pAct As Action(Of Form))
        AnswerWhen(Function()
                       Dim f = OpenForm(pTypeName)
                       Return If(f IsNot Nothing AndAlso f.Modal, f, Nothing)
                   End Function, Sub(f) pAct(CType(f, Form)))
    End Sub

    Friend Sub AnswerWhen(pReady As Func(Of Object), pAct As Action(Of Object))
        If Invoker Is Nothing Then
            Invoker = New Control
            Invoker.CreateControl()
            Dim th As New Threading.Thread(Sub()
                                               Do
                                                   Threading.Thread.Sleep(50)
                                                   If Not Posted Then
                                                       Posted = True
                                                       Invoker.BeginInvoke(New Action(AddressOf TryNext))
                                                   End If
                                               Loop
                                           End Sub) With {.IsBackground = True}
            th.Start()
        End If
        Pending.Add(Tuple.Create(pReady, pAct))
    End Sub
    Private Invoker As Control
    Private Posted As Boolean
    Private ReadOnly Pending As New List(Of Tuple(Of Func(Of Object), Action(Of Object)))

    Private Sub TryNext()
        Posted = False
        If Pending.Count = 0 Then Exit Sub
        Dim p = Pending(0)
        Dim target = p.Item1.Invoke()
        If target Is Nothing Then Exit Sub
        Pending.RemoveAt(0)
        Try
            p.Item2.Invoke(target)
        Catch ex As Exception
            ' A failed answer closes its window, so the test goes on and fails instead of hanging.
            Console.WriteLine("Answer failed: " & ex.ToString)
            If TypeOf target Is Form Then CType(target, Form).Close()
        End Try
    End Sub

    ''' <summary>Picks pPath in the next context menu that pOwner shows (the product builds a new one each time).</summary>
    Friend Sub AnswerMenu(pOwner As Control, ParamArray pPath As String())
        Dim old = pOwner.ContextMenu
        AnswerWhen(Function() If(pOwner.ContextMenu Is old, Nothing, pOwner.ContextMenu),
                   Sub(m)
                       MenuItem(CType(m, Menu), pPath).PerformClick()
                       ' What the menu does after a click on an item: it closes.
                       Dim tr = GetType(Menu).GetField("tracker", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(m)
                       tr.GetType.GetMethod("Deactivate", BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).Invoke(tr, Nothing)
                   End Sub)
    End Sub

    ''' <summary>Answers the next message box with the button pButton, keeping its text in Said.</summary>
    Friend Sub AnswerMsg(pButton As String)
        Answer("eafMsgBox", Sub(f)
                                Said.Add(Find(Of Label)(f, "lblMessage").Text)
                                ButtonText(f, pButton).PerformClick()
                            End Sub)
    End Sub
    Friend ReadOnly Said As New List(Of String)

    ''' <summary>Answers the next file dialog with pFile.</summary>
    Friend Sub AnswerFile(pFile As String)
        Answer("DialogForm", Sub(f)
                                 f.Controls.OfType(Of ComboBox).First(Function(c) c.GetType Is GetType(ComboBox) AndAlso Not c.Text.Contains("*")).Text = pFile
                                 f.Controls.OfType(Of Button).First(Function(b) b.Text = "Open" OrElse b.Text = "Save").PerformClick()
                             End Sub)
    End Sub

    Friend Function ButtonText(pRoot As Control, pText As String) As Button
        Return All(pRoot).OfType(Of Button).First(Function(b) b.Text = pText)
    End Function

    Friend Function All(pRoot As Control) As IEnumerable(Of Control)
        Return pRoot.Controls.Cast(Of Control).SelectMany(Function(c) {c}.Concat(All(c)))
    End Function

    ''' <summary>Raises a protected event method (OnClick, OnMouseDown, …) of a control, as its window would.</summary>
    Friend Sub Raise(pControl As Control, pMethod As String, pArgs As EventArgs)
        pControl.GetType.GetMethod(pMethod, BindingFlags.Instance Or BindingFlags.NonPublic, Nothing, {pArgs.GetType}, Nothing).Invoke(pControl, {pArgs})
        Pump(2)
    End Sub

    Friend Sub Mouse(pControl As Control, pMethod As String, pButton As MouseButtons, pX As Integer, pY As Integer)
        Raise(pControl, pMethod, New MouseEventArgs(pButton, 1, pX, pY, 0))
    End Sub

    Friend Function Manager(pDesigner As Form) As Control
        Return pDesigner.Controls(0)
    End Function

    Friend Function List(pDesigner As Form) As ListView
        Return Find(Of ListView)(pDesigner, "lvFBLibrary")
    End Function

    ''' <summary>Clicks the list row of the definition named pName.</summary>
    Friend Sub SelectRow(pDesigner As Form, pName As String)
        Dim lv = List(pDesigner)
        Dim item = lv.Items.Cast(Of ListViewItem).First(Function(i) i.SubItems(4).Text = pName)
        item.Selected = True
        Raise(lv, "OnClick", EventArgs.Empty)
    End Sub

    ''' <summary>Right-clicks the list and picks the context menu entry pText.</summary>
    Friend Sub ListMenu(pDesigner As Form, pText As String)
        Mouse(List(pDesigner), "OnMouseDown", MouseButtons.Right, 5, 5)
        Manager(pDesigner).ContextMenu.MenuItems.Cast(Of MenuItem).First(Function(m) m.Text = pText).PerformClick()
        Pump()
    End Sub

    Friend Function Def(pName As String) As FormDefinition
        Return EFCP.FBFS.FDs.FirstOrDefault(Function(f) f.Name = pName)
    End Function

    ''' <summary>Opens the builder window on the selected definition with the Edit button and returns its design panel.</summary>
    Friend Function Builder(pDesigner As Form, pName As String) As Panel
        SelectRow(pDesigner, pName)
        Click(pDesigner, "btEdit")
        Return Find(Of Panel)(OpenForm("FB_Form"), "FB_Panel")
    End Function

    Friend Function MenuItem(pMenu As Menu, ParamArray pPath As String()) As MenuItem
        Dim m As Menu = pMenu
        For Each p In pPath
            m = m.MenuItems.Cast(Of MenuItem).First(Function(i) i.Text = p)
        Next
        Return CType(m, MenuItem)
    End Function

    ''' <summary>Presses (or releases) the Ctrl key on the X display, with pForm's window focused, as a user holding Ctrl.</summary>
    Friend Sub Ctrl(pForm As Form, pDown As Boolean)
        Dim dpy = XOpenDisplay(IntPtr.Zero)
        XSetInputFocus(dpy, pForm.Handle, 2, IntPtr.Zero)
        XTestFakeKeyEvent(dpy, XKeysymToKeycode(dpy, New IntPtr(&HFFE3)), pDown, IntPtr.Zero)
        XCloseDisplay(dpy)
        Pump(20)
    End Sub
    <DllImport("libX11.so.6")> Private Function XOpenDisplay(n As IntPtr) As IntPtr
    End Function
    <DllImport("libX11.so.6")> Private Function XCloseDisplay(d As IntPtr) As Integer
    End Function
    <DllImport("libX11.so.6")> Private Function XKeysymToKeycode(d As IntPtr, k As IntPtr) As Byte
    End Function
    <DllImport("libX11.so.6")> Private Function XSetInputFocus(d As IntPtr, w As IntPtr, r As Integer, t As IntPtr) As Integer
    End Function
    <DllImport("libXtst.so.6")> Private Function XTestFakeKeyEvent(d As IntPtr, k As UInteger, press As Boolean, delay As IntPtr) As Integer
    End Function
End Module
