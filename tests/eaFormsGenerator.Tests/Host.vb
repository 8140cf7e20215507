Imports eaFormslibrary
Imports eaFormslibrary.FormDefinitions
Imports eaFormsGenerator.FGPanel
Imports VelriNex.xeaObject

''' <summary>
''' Plays the add-in's part for the generator: a model in the host stand-in, a form definition,
''' and an FG_Panel in a form wired as FG_Form wires it. Answers the modal dialogs the controls open.
''' </summary>
Friend Class Host
    Implements IDisposable

    Friend ReadOnly Repo As New EA.StandInRepository()
    Friend ReadOnly Pkg As EA.Package
    Friend Form As Form
    Friend Panel As FG_Panel
    ''' <summary>Next-form requests the panel raised: "form:name" or "item:name".</summary>
    Friend ReadOnly Requests As New List(Of String)
    ''' <summary>Texts of the message boxes answered.</summary>
    Friend ReadOnly Messages As New List(Of String)
    Private ReadOnly timers As New List(Of Timer)

    Friend Sub New()
        EFCP.eaf_Repository = Repo
        Dim root As EA.Package = Repo.Models.AddNew("Model", "")
        root.Update()
        Pkg = root.Packages.AddNew("P", "")
        Pkg.Update()
        ' A dialog left unanswered is closed after 10 s, so a broken job fails instead of hanging.
        Dim watchdog As New Timer With {.Interval = 10000}
        timers.Add(watchdog)
        AddHandler watchdog.Tick, Sub()
                                      For Each o In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal).ToList()
                                          Console.Error.WriteLine("closing unanswered " & o.GetType().Name & ": " & o.Text)
                                          o.Close()
                                      Next
                                  End Sub
        watchdog.Start()
    End Sub

    Friend Function Add(pName As String, pType As String, Optional pParent As EA.Element = Nothing) As EA.Element
        Dim c As EA.Collection = If(pParent Is Nothing, Pkg.Elements, pParent.Elements)
        Dim e As EA.Element = c.AddNew(pName, pType)
        e.Update()
        Return e
    End Function

    Friend Function Link(pFrom As EA.Element, pTo As EA.Element, Optional pType As String = "Association", Optional pStereotype As String = "") As EA.Connector
        Dim c As EA.Connector = pFrom.Connectors.AddNew("", pType)
        c.SupplierID = pTo.ElementID
        c.Stereotype = pStereotype
        c.Update()
        Return c
    End Function

    ''' <summary>Builds the panel for the item from a definition holding the controls, in a shown form.</summary>
    Friend Function Show(pItem As Object, ParamArray pControls() As I_ControlProperties) As FG_Panel
        Dim fd As New FormDefinition With {.Name = "F", .width = 500, .Height = 400}
        Dim y = 0
        For Each cd In pControls
            cd.y = y
            y += cd.height
            fd.Controls.Add(cd)
        Next
        Dim item As I_xeaObject = If(TypeOf pItem Is EA.Connector, New xeaConnector(pItem), New xeaElement(pItem))
        Panel = New FG_Panel(item, fd, True, New Dictionary(Of String, String) From {{"txt", "/bin/sh"}}, False)
        Panel.Dock = DockStyle.Fill
        Panel.FG_Panel_ParentType = FG_Panel.PanelType.Form
        Form = New Form With {.Size = New Size(fd.width, fd.Height)}
        Form.Controls.Add(Panel)
        AddHandler Panel.CloseContainer, Sub(p) Form.Close()
        AddHandler Panel.RequestNexteaFormByName, Sub(id As UInteger, ByRef i As I_xeaObject, n As String) Requests.Add("form:" & n)
        AddHandler Panel.RequestNextElementeaFormByEAItem, Sub(id As UInteger, ByRef i As I_xeaObject, g As Boolean) Requests.Add("item:" & i.EAName)
        Form.Show()
        Application.DoEvents()
        Return Panel
    End Function

    ''' <summary>The panel's control whose Name or Text is pKey.</summary>
    Friend Function Ctl(pKey As String) As Control
        Return Panel.Controls.Cast(Of Control).First(Function(c) c.Name = pKey OrElse c.Text = pKey)
    End Function

    Friend Sub Click(pKey As String)
        CType(Ctl(pKey), Button).PerformClick()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Answers the next dialog whose Name or type name is pName with pAct, on the dialog's thread.
    ''' A watching thread posts the answer, so it also reaches dialogs opened by another answer.
    ''' </summary>
    Friend Sub Answer(pName As String, pAct As Action(Of Form))
        Dim t As New Threading.Thread(Sub()
                                          Do Until disposed
                                              Dim f As Form = Nothing
                                              Try
                                                  f = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(o) (o.Name = pName OrElse o.GetType().Name = pName) AndAlso o.Visible AndAlso Not answered.Contains(o))
                                              Catch ex As InvalidOperationException
                                                  ' The form list changed while it was read; read it again.
                                              End Try
                                              If f IsNot Nothing AndAlso f.IsHandleCreated Then
                                                  Try
                                                      f.BeginInvoke(pAct, f)
                                                      answered.Add(f)
                                                      Return
                                                  Catch ex As InvalidOperationException
                                                  End Try
                                              End If
                                              Threading.Thread.Sleep(50)
                                          Loop
                                      End Sub) With {.IsBackground = True}
        t.Start()
    End Sub
    Private disposed As Boolean
    Private ReadOnly answered As New HashSet(Of Form)

    ''' <summary>Answers the next message box with OK and keeps its text.</summary>
    Friend Sub AnswerMessage()
        Answer("eafMsgBox", Sub(f)
                                Messages.Add(Find(f, "lblMessage").Text)
                                f.DialogResult = DialogResult.OK
                            End Sub)
    End Sub

    Friend Shared Function Find(pForm As Control, pName As String) As Control
        Return pForm.Controls.Find(pName, True)(0)
    End Function

    Friend Shared Sub Press(pForm As Control, pButton As String)
        CType(Find(pForm, pButton), Button).PerformClick()
    End Sub

    ''' <summary>Raises a protected event method (OnDoubleClick, OnMouseDown...) of a control.</summary>
    Friend Shared Sub Raise(pControl As Control, pMethod As String, pArgs As EventArgs)
        GetType(Control).GetMethod(pMethod, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(pControl, {pArgs})
        Application.DoEvents()
    End Sub

    ''' <summary>Selects row pIndex of a list view and double-clicks it.</summary>
    Friend Shared Sub DoubleClickRow(pList As Control, pIndex As Integer)
        Dim lv = CType(pList, ListView)
        lv.Items(pIndex).Selected = True
        Raise(lv, "OnDoubleClick", EventArgs.Empty)
    End Sub

    Friend Shared Function Rows(pList As Control) As List(Of String)
        Return CType(pList, ListView).Items.Cast(Of ListViewItem).Select(Function(i) String.Join("|", i.SubItems.Cast(Of ListViewItem.ListViewSubItem).Skip(2).Select(Function(s) s.Text))).ToList()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The form goes first: closing it saves the panel again, which may still ask something.
        If Form IsNot Nothing Then Form.Dispose()
        disposed = True
        For Each t In timers
            t.Dispose()
        Next
        Repo.Close()
    End Sub
End Class
