''' <summary>
''' WebForm1 with a control set into each of its WithEvents members, the dialogs made without
''' running WebDialogBase's constructor (behind its licence check), and a click raised on a button.
''' </summary>
Public Class WebForm1Tests
    Private Const Flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance

    <Theory>
    <InlineData("MessageDialog_DesignTime_CatchResponse1", "MessageDialog1", "WebDialogMessagePage.htm?message=Would+you+like+to+save+your+changes%3f\u0026icon=Confirm\u0026buttons=YesNo\u0026code=1001\u0026")>
    <InlineData("MessageDialog_DesignTime_CatchResponse2", "MessageDialog1", "WebDialogMessagePage.htm?message=The+operation+failed.++Would+you+like+to+try+again%3f\u0026icon=Error\u0026buttons=RetryCancel\u0026code=9000\u0026")>
    <InlineData("ListBoxDialog_DesignTime_CatchResponseMultiple", "ListBoxDialog1", "WebDialogListBoxPage.htm?message=Which+states+have+you+visited%3f\u0026icon=Confirm\u0026buttons=OKCancel\u0026code=4001\u0026codevisibility=visible\u0026selecttype=Multiple\u0026")>
    <InlineData("MessageDialog_DesignTime_DisplayOnly", "MessageDialog1", "WebDialogMessagePage.htm?")>
    <InlineData("InputDialog_DesignTime", "InputDialog1", "WebDialogInputPage.htm?")>
    <InlineData("DropDownDialog_DesignTime_CatchResponse", "DropDownDialog1", "WebDialogDropDownPage.htm?")>
    <InlineData("ListBoxDialog_DesignTime_CatchResponseSingle", "ListBoxDialog1", "WebDialogListBoxPage.htm?")>
    <InlineData("CustomDialog_CatchResponse", "CustomDialog1", "CustomDialogPage.htm")>
    Public Sub EachButtonOpensItsDialog(button As String, dialog As String, url As String)
        Dim form As WebForm1 = FormWithControls()
        Dim clicked As Button = CType(GetType(WebForm1).GetProperty(button, Flags).GetValue(form), Button)
        GetType(Button).GetMethod("OnClick", Flags).Invoke(clicked, New Object() {EventArgs.Empty})
        Assert.Matches("WebDialog_Open\('" & Regex.Escape(url) & "[^']*', '" & dialog & "', ", StartupScripts(form))
    End Sub

    Private Shared Function FormWithControls() As WebForm1
        AppDomain.CurrentDomain.SetData(".appVPath", "/")
        AppDomain.CurrentDomain.SetData(".appPath", Path.GetTempPath().TrimEnd("/"c) & "/")
        Dim form As New WebForm1() With {.AppRelativeVirtualPath = "~/WebForm1.aspx"}
        For Each member As PropertyInfo In GetType(WebForm1).GetProperties(Flags Or BindingFlags.DeclaredOnly)
            Dim control As Control
            If GetType(WebDialogBase).IsAssignableFrom(member.PropertyType) Then
                control = CType(FormatterServices.GetUninitializedObject(member.PropertyType), Control)
                GetType(Control).GetConstructor(Type.EmptyTypes).Invoke(control, Nothing)
                GetType(WebDialogBase).GetField("mScriptKey", Flags).SetValue(control, "PririRo.WebDialogs.WebDialogBase")
            Else
                control = CType(Activator.CreateInstance(member.PropertyType), Control)
            End If
            control.ID = member.Name
            form.Controls.Add(control)
            member.SetValue(form, control)
        Next
        ' As WebForm1.aspx sets it.
        CType(form.FindControl("CustomDialog1"), CustomDialog).HTMLPage = "CustomDialogPage.htm"
        Return form
    End Function

    ''' <summary>
    ''' The startup scripts that the page would render, through the writer of Mono's ClientScriptManager.
    ''' </summary>
    Private Shared Function StartupScripts(form As Page) As String
        Dim text As New StringWriter()
        GetType(ClientScriptManager).GetMethod("WriteStartupScriptBlocks", Flags).Invoke(form.ClientScript, New Object() {New HtmlTextWriter(text)})
        Return text.ToString()
    End Function
End Class
