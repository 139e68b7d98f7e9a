Imports System.Reflection
Public Class frmAbout
    Private Sub BtnOK_Click(sender As Object, e As EventArgs) Handles BtnOK.Click
        Me.Close()
    End Sub

    Private Sub frmAbout_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Reads the version resource of the running executable file on disk.
        Dim myVersionInfo As FileVersionInfo = FileVersionInfo.GetVersionInfo(Assembly.GetExecutingAssembly().Location)
        Me.Text = "北野機工用aftamaｿｰｽﾃﾞｰﾀ作成ﾂｰﾙ"
        lblTitle.Text = "北野機工用aftamaｿｰｽﾃﾞｰﾀ作成ﾂｰﾙ"
        lblVersion.Text = "Version" + Space(1) + myVersionInfo.ProductVersion
        lblDescription.Text = My.Application.Info.Copyright
        TextBoxDisclaimer.Text = "警告！　この製品は、日本国著作権法及び国際条約により保護されています。" +
                                 "この製品の全部または一部を無断で複製したり、無断で複製物を頒布すると、著作権の侵害となりますのでご注意ください"

    End Sub
End Class
