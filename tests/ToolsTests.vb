Imports Xunit

Public Class ToolsTests

    <Fact>
    Public Sub ToolsFormHasToolLabelsTaskListAndOptionFields()
        ' Creating the form inside Using disposes it and its controls even when an assertion
        ' fails.
        Using frm As New frmTools()
            For intNo As Short = 1 To 12
                ' The twelve tool labels, indexed from 1, must sit directly on Panel1, while the
                ' task list and option controls below sit on pctForm.
                Assert.Same(frm.Panel1, frm.SelectToolLbl(intNo).Parent)
            Next
            Assert.Same(frm.pctForm, frm.lstTaskList.Parent)
            For intNo As Short = 1 To 14
                Assert.Same(frm.pctForm, frm.SelectTxt(intNo).Parent)
                Assert.Same(frm.pctForm, frm.SelectChk(intNo).Parent)
            Next
            Assert.Same(frm.pctForm, frm.SelectTxS(142).Parent)
            Assert.Same(frm.pctForm, frm.SelectCmb(5).Parent)
            Assert.Same(frm.pctForm, frm.SelectCmd(5).Parent)
        End Using
    End Sub

    <Fact>
    Public Sub EveryFormIsCreatedWithoutResourceError()
        Dim strFailed As New List(Of String)
        Assert.True(RpTransfer.rpSettings.NewClientApp(True))   ' an application with no server yet: no form asks for one
        For Each typForm As Type In GetType(frmTools).Assembly.GetTypes()
            ' Activator.CreateInstance needs a concrete type with a parameterless constructor, so
            ' other forms are skipped.
            If Not GetType(Form).IsAssignableFrom(typForm) OrElse typForm.IsAbstract OrElse typForm.GetConstructor(Type.EmptyTypes) Is Nothing Then Continue For
            Try
                Activator.CreateInstance(typForm)
            Catch ex As Exception
                ' Failures are collected rather than thrown, so one run reports every failing
                ' form; GetBaseException unwraps the TargetInvocationException that reflection
                ' wraps around constructor errors.
                strFailed.Add(typForm.Name & ": " & ex.GetBaseException().Message)
            End Try
        Next
        RpTransfer.rpSettings.AppSettings.Changed = False
        Assert.Empty(strFailed)
    End Sub

    <Fact>
    Public Sub AutoOpenSettingIsKeptForTheNextStart()
        Dim blnOld As Boolean = MySettings.Default.LastAppAutoopen
        Assert.Equal(120, MySettings.Default.zoomSize)
        ' Inverting the old value ensures the saved value differs, whichever it was.
        MySettings.Default.LastAppAutoopen = Not blnOld
        MySettings.Default.Save()
        ' A fresh instance reads the stored value, not the one cached in Default.
        Assert.Equal(Not blnOld, New MySettings().LastAppAutoopen)
        MySettings.Default.LastAppAutoopen = blnOld
        MySettings.Default.Save()
    End Sub

End Class
