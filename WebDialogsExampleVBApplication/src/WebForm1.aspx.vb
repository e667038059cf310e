''' <summary>
''' Code-behind for a page of demo buttons, each of which opens one of several PririRo.WebDialogs
''' dialogs and then reacts when that dialog closes. A button Click handler may set dialog
''' properties such as Buttons, Icon, Message or SelectType, then calls Open, optionally with an
''' Int16 code. Each dialog's DialogClosed handler reads the returned button, code and value from
''' its event args. The message and list box handlers branch on the same codes their buttons pass to
''' Open, so one handler can tell apart several launches of a single dialog control.
''' </summary>
Public Class WebForm1
    Inherits System.Web.UI.Page
    Protected WithEvents CustomDialog_CatchResponse As System.Web.UI.WebControls.Button
    Protected WithEvents Label3 As System.Web.UI.WebControls.Label
    Protected WithEvents ListBoxDialog_DesignTime_CatchResponseMultiple As System.Web.UI.WebControls.Button
    Protected WithEvents ListBoxDialog_DesignTime_CatchResponseSingle As System.Web.UI.WebControls.Button
    Protected WithEvents DropDownDialog_DesignTime_CatchResponse As System.Web.UI.WebControls.Button
    Protected WithEvents InputDialog_DesignTime As System.Web.UI.WebControls.Button
    Protected WithEvents MessageDialog_DesignTime_CatchResponse2 As System.Web.UI.WebControls.Button
    Protected WithEvents MessageDialog_DesignTime_CatchResponse1 As System.Web.UI.WebControls.Button
    Protected WithEvents MessageDialog_DesignTime_DisplayOnly As System.Web.UI.WebControls.Button
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' The dialog controls are declared WithEvents so that the Handles clauses further down can
    ''' bind their DialogClosed events without explicit AddHandler calls.
    ''' </summary>
    Protected WithEvents MessageDialog1 As PririRo.WebDialogs.MessageDialog
    Protected WithEvents InputDialog1 As PririRo.WebDialogs.InputDialog
    Protected WithEvents DropDownDialog1 As PririRo.WebDialogs.DropDownDialog
    Protected WithEvents ListBoxDialog1 As PririRo.WebDialogs.ListBoxDialog
    Protected WithEvents CustomDialog1 As PririRo.WebDialogs.CustomDialog

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Runs on the page's Init event, before Load, so designer setup in InitializeComponent
    ''' finishes before any postback handlers fire.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
    End Sub

    Private Sub MessageDialog_DesignTime_DisplayOnly_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MessageDialog_DesignTime_DisplayOnly.Click
        ' Open is called without changing any properties, so the dialog shows whatever Buttons,
        ' Icon and Message the control holds at that moment, and it passes no code for the close
        ' handler to match.
        Me.MessageDialog1.Open()
    End Sub

    Private Sub MessageDialog_DesignTime_CatchResponse1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MessageDialog_DesignTime_CatchResponse1.Click
        ' All three properties are set before Open so that the dialog appears as a Yes/No
        ' confirmation rather than with its current settings.
        Me.MessageDialog1.Buttons = PririRo.WebDialogs.MessageButtonConfig.YesNo
        Me.MessageDialog1.Icon = PririRo.WebDialogs.DialogIcon.Confirm
        Me.MessageDialog1.Message = "Would you like to save your changes?"
        ' The code 1001 is what the Case 1001S branch in MessageDialog1_Close matches, which ties
        ' this launch to its response.
        Me.MessageDialog1.Open(1001S)
    End Sub

    Private Sub MessageDialog_DesignTime_CatchResponse2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MessageDialog_DesignTime_CatchResponse2.Click
        Me.MessageDialog1.Buttons = PririRo.WebDialogs.MessageButtonConfig.RetryCancel
        Me.MessageDialog1.Icon = PririRo.WebDialogs.DialogIcon.Error
        Me.MessageDialog1.Message = "The operation failed.  Would you like to try again?"
        ' The code 9000 keeps this Retry/Cancel launch apart from the 1001 confirmation, even
        ' though both use the same MessageDialog1 control.
        Me.MessageDialog1.Open(9000S)
    End Sub

    Private Sub MessageDialog1_Close(ByVal sender As Object, ByVal e As PririRo.WebDialogs.MessageDialogEventArgs) Handles MessageDialog1.DialogClosed
        ' Launches that used Open with no code match neither Case, so no branch runs for them.
        Select Case e.Code

            Case 1001S
                ' The button is compared as a case-sensitive string, so the text must match
                ' exactly, for example "Yes", not "yes".
                If e.Button = "Yes" Then
                Else 'No chosen
                End If

            Case 9000S
                If e.Button = "Retry" Then
                Else 'Cancel chosen
                End If

        End Select
    End Sub

    Private Sub InputDialog_DesignTime_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InputDialog_DesignTime.Click
        Me.InputDialog1.Open()
    End Sub

    ''' <summary>
    ''' Reads the pressed button, the Open code and the text the user typed from the event args.
    ''' </summary>
    Private Sub InputDialog_Close(ByVal sender As Object, ByVal e As PririRo.WebDialogs.InputDialogEventArgs) Handles InputDialog1.DialogClosed
        Dim strButton As String = e.Button
        Dim intCode As Int16 = e.Code
        Dim InputDialogValue As String = e.InputValue
    End Sub
    Private Sub DropDownDialog_DesignTime_CatchResponse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DropDownDialog_DesignTime_CatchResponse.Click
        Me.DropDownDialog1.Open()
    End Sub

    ''' <summary>
    ''' Reads the pressed button, the Open code and the chosen drop-down value in the same pattern
    ''' as the input dialog.
    ''' </summary>
    Private Sub DropDownDialog1_Close(ByVal sender As Object, ByVal e As PririRo.WebDialogs.DropDownDialogEventArgs) Handles DropDownDialog1.DialogClosed
        Dim strButton As String = e.Button
        Dim intCode As Int16 = e.Code
        Dim DropDownDialogValue As String = e.DropDownValue
    End Sub

    Private Sub ListBoxDialog_DesignTime_CatchResponseSingle_Click(ByVal sender As System.Object, _
                                                                   ByVal e As System.EventArgs) _
                                                                   Handles ListBoxDialog_DesignTime_CatchResponseSingle.Click
        ' No code is passed here, and no Open call in this class passes 4000S, which is the code
        ' the Case 4000S branch tests.
        Me.ListBoxDialog1.Open()
    End Sub

    Private Sub ListBoxDialog_DesignTime_CatchResponseMultiple_Click(ByVal sender As System.Object, _
                                                                     ByVal e As System.EventArgs) _
                                                                     Handles ListBoxDialog_DesignTime_CatchResponseMultiple.Click

        Me.ListBoxDialog1.Message = "Which states have you visited?"
        ' Switching SelectType to Multiple lets ListBoxValues carry more than one entry when the
        ' dialog closes.
        Me.ListBoxDialog1.SelectType = PririRo.WebDialogs.ListBoxSelectType.Multiple
        Me.ListBoxDialog1.Open(4001S)
    End Sub

    Private Sub ListBoxDialog1_Close(ByVal sender As Object, _
                                    ByVal e As PririRo.WebDialogs.ListBoxDialogEventArgs) _
                                    Handles ListBoxDialog1.DialogClosed

        Dim strValue As String
        Dim i As Int16
        Select Case e.Code

            ' The Nothing test is the only guard, so reading element 0 depends on the array
            ' holding at least one value.
            Case 4000S 'SingleSelect Dialog

                If e.Button = "OK" Then
                    If Not e.ListBoxValues Is Nothing Then
                        strValue = e.ListBoxValues(0)
                    End If
                End If


            ' With an empty array the loop runs zero times, because the upper bound is Length - 1
            ' = -1. With three picks it visits indexes 0, 1 and 2.
            Case 4001S 'MultipleSelect Dialog

                If e.Button = "OK" Then
                    If Not e.ListBoxValues Is Nothing Then

                        'In this instance, you should check the returned list box values.
                        'Selected list values are returned in an array of strings of SelectedValues
                        For i = 0 To e.ListBoxValues.Length - 1
                            strValue = e.ListBoxValues(i)
                        Next i

                    End If
                End If
        End Select
    End Sub

    Private Sub CustomDialog_CatchResponse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CustomDialog_CatchResponse.Click
        'Set Properties at runtime here or use Close event
        Me.CustomDialog1.Open()
    End Sub


    Private Sub CustomDialog1_Close(ByVal sender As Object, _
                                    ByVal e As PririRo.WebDialogs.CustomDialogEventArgs) _
                                    Handles CustomDialog1.DialogClosed

        ' Response must not be Nothing, because Split is called on it directly.
        Dim strResponse As String = e.Response
        Dim strSplit As Char() = {"~"c}
        ' The response is split on each tilde. For example, "a~b~c" gives {"a", "b", "c"}, and a
        ' response with no tilde gives a one-element array.
        Dim values() As String = strResponse.Split(strSplit)

    End Sub

End Class
