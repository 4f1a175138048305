Imports System.IO
Imports Microsoft.Win32


Public NotInheritable Class ExpiredDialog

    Private expiryMsg As String
    Private Const purchaseURL As String = "http://store.kagi.com/cgi-bin/store.cgi?storeID=YOUR_STORE_ID"
    Private ApplicationTitle As String

    Private Declare Function FindExecutable _
        Lib "shell32.dll" Alias "FindExecutableA" _
        (ByVal lpFile As String, _
         ByVal lpDirectory As String, _
         ByVal lpResult As String) As Integer

    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        ' The designer gives this button DialogResult Cancel, so it is set to OK here and the
        ' caller sees OK after Close.
        DialogResult = Windows.Forms.DialogResult.OK

        Call buyNow()


        Me.Close()
    End Sub

    Private Sub buyNow()
        Dim lngResult As Long
        Dim sExec As String
        Dim tempFilename As String
        Dim sw As StreamWriter

        Try
            'get the default browser executable and launch it with the product purchase URL
            sExec = New String(" "c, 300)
            tempFilename = Application.StartupPath & "\tempFile.htm"

            'make a temp HTML file
            sw = File.CreateText(tempFilename)
            sw.Write("<html></html>")
            sw.Close()

            ' FindExecutable looks up the program associated with .htm files, so the temp file has
            ' to exist first. The result is written into the space-filled buffer and trimmed on
            ' the next line.
            lngResult = FindExecutable(tempFilename, vbNullString, sExec)
            sExec = sExec.Trim

            ' A return value of 32 or less means failure. In that case no browser is started and
            ' no message is shown.
            If Not (lngResult <= 32 Or sExec = String.Empty) Then
                'run browser from the command line with target URL as the argument.
                Process.Start(sExec, purchaseURL)
            End If

            'delete temp file.
            File.Delete(tempFilename)
        Catch ex As Exception
            'just display the buy now message
            MsgBox("To purchase " & ProductName & " go to the following URL: " & vbCrLf & vbCrLf & purchaseURL, MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, "Purchase " & ProductName)
        End Try
    End Sub

    Public Sub New()
        Call MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        SetTopLevel(True)

        If Not My.Application.Info.Title = "" Then
            ApplicationTitle = My.Application.Info.Title
        Else
            ApplicationTitle = Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)
        End If

        expiryMsg = "The 30 day free trial period is over." & vbCrLf & ApplicationTitle & " will continue to work with limited functionality." & vbCrLf & _
            "For full functionality kindly buy " & ApplicationTitle & "."

        'set Message
        lblMsg.Text = expiryMsg
    End Sub

    Private Sub ExpiredDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Text = Me.ApplicationTitle
        ' This takes the icon of the application's main form, so a main form must exist when this
        ' dialog loads.
        Me.Icon = My.Application.ApplicationContext.MainForm.Icon
    End Sub

End Class
