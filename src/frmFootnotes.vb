' Shows the footnote text for one data record in a dialog with a single tab. The caller sets
' Data_NId before the form is shown. On load the form lays out and localizes its controls, queries
' the footnote for that id, and fades in. The done button fades the form out and closes it.
Imports System.Windows.Forms
Imports GaltaRio.UC

Public Class frmFootnotes
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm

    Private mDataNid As String

#Region "Constructor"
    Public Sub New()
        MyBase.New()
        Me.InitializeComponent()
        Me.Mirrored = [Global].gbRTL
    End Sub
#End Region

    ''' <summary>
    ''' Must be set before Load runs, because the load handler converts the stored string to an
    ''' integer to build the query; a non-numeric value makes CInt throw there.
    ''' </summary>
    Public WriteOnly Property Data_NId() As Object
        Set(ByVal Value As Object)
            mDataNid = CStr(Value)
        End Set
    End Property

    Private Sub ApplyLanguageString()
        Dim objLang As Xml.XmlDocument
        objLang = [Global].GetLanguageFile()

        UC.Common.CommonUtility.ApplyFont(Me)
        pnlFootNote.Mirrored = [Global].gbRTL
        Dim iRTL As Integer = Math.Abs(CInt([Global].gbRTL))
        pnlFootNote.Mirrored = [Global].gbRTL
        pnlBottom.Mirrored = [Global].gbRTL
        Tabs.Mirrored = [Global].gbRTL
        Panel1.Mirrored = [Global].gbRTL


        ' The localized caption is reused as the title of the only tab.
        Me.Text = [Global].GetLngStringValue(objLang, "FOOTNOTES")
        Tabs.TabPages(0).Text = Me.Text


        Dim ttpMsgs As New System.Windows.Forms.ToolTip
        ttpMsgs.SetToolTip(btnDone, [Global].GetLngStringValue(objLang, "OK"))
        ttpMsgs = Nothing

        objLang = Nothing
    End Sub

    Private Sub PageFormatting()
        ' Right-aligns the done button so its right edge sits 20 pixels inside the form's width.
        btnDone.Left = Me.Width - btnDone.Width - 20
        SetSplitters(Me)
    End Sub

    Private Sub frmFootnotes_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        PageFormatting()
        ApplyLanguageString()

        Dim sSQL As String
        ' Round-tripping through CInt normalizes the id text, so " 42" is passed on as "42".
        sSQL = goDIQueries.Footnote.GetFootnoteFromDataNId(CStr(CInt(mDataNid)))

        Dim odvFND As DataView
        odvFND = goDIConnection.ExecuteDataTable(sSQL).DefaultView
        If Not IsNothing(odvFND) Then
            If odvFND.Count > 0 Then
                Dim odrFND As DataRowView = odvFND.Item(0)
                ' The panel stays hidden unless the first row's FootNote is non-null and
                ' non-empty; any rows after the first are ignored.
                pnlFootNote.Visible = False
                If Not IsDBNull(odrFND("FootNote")) Then
                    If odrFND("FootNote").ToString.Length > 0 Then
                        pnlFootNote.Visible = True
                        Me.lblfootNote.Text = odrFND("FootNote").ToString
                    End If
                End If
                odrFND = Nothing
            End If
        End If
        FadeInForm(Me)
    End Sub

    Private Sub btnDone_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDone.Click
        FadeOutForm(Me)
        Me.Close()
    End Sub
End Class
