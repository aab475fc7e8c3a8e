''' <summary>
''' A sidebar control that shows one tip at a time from a tips XML file in the plugins folder and,
''' for unregistered serial numbers, a trial-status panel. Load reads the file and picks a random
''' starting row. RefreshTip redraws both sections from the shared Position and is called again by
''' the left and right buttons and on every resize. The More link opens the current row's Link
''' column.
''' </summary>
Public Class LeftNavControl

    Private Tips As New DataSet
    Private Position As Integer = 0

    Private Sub LeftNavControl_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Tips.ReadXml(Globals.PluginsFolder & "\TipsTricks.xml")
        Randomize()
        ' The Double result is rounded when it is stored in the Integer. For example, with 5 rows,
        ' Rnd 0.6 times 4 gives 2.4, which becomes row 2, so the start falls in 0 to Count-1.
        Position = Rnd() * (Tips.Tables(0).Rows.Count - 1)
        RefreshTip()
    End Sub

    Public Sub RefreshTip()
        ' A serial of Nothing hides the trial panel. An empty serial or "Unregistered" shows it,
        ' and any other value hides it.
        If Globals.SerialNumber Is Nothing Then
            pnlTrial.Visible = False
        Else
            If Globals.SerialNumber = "" Or Globals.SerialNumber = "Unregistered" Then
                Dim trial As New Activation
                If trial.NumDaysLeftInTrial = 0 Then
                    lblTrial.Text = "Your trial version has expired.  No data will be displayed until you purchase WelvoVia Dash."
                    lblTrial.ForeColor = Color.Red
                Else
                    lblTrial.Text = String.Format("You have {0} days remaining in your trial version.", trial.NumDaysLeftInTrial)
                End If
                'Dynamically resize height of this label
                Dim graphic As Graphics = CreateGraphics()
                Dim sizef As SizeF
                ' A zero height leaves the measured height unbounded while the text wraps at the
                ' label width, so the label grows to fit every line. Resize re-runs this because a
                ' new width changes the wrapping.
                sizef = graphic.MeasureString(lblTrial.Text, lblTrial.Font, New Size(lblTrial.Size.Width, 0), Nothing)
                graphic.Dispose()
                lblTrial.Height = sizef.Height
                ' The panel height is the sum of its stacked title, message label and buy link,
                ' plus 4.
                pnlTrial.Height = pnlTrialTitle.Height + lblTrial.Height + lnkBuyNow.Height + 4
                pnlTrial.Visible = True
            Else
                pnlTrial.Visible = False
            End If
        End If
        ' The tip section is left unchanged when the file produced no table or Position is past
        ' the last row.
        If Tips.Tables.Count > 0 AndAlso Tips.Tables(0).Rows.Count > Position Then
            Dim Name, ShortDescription, LongDescription, Link As String
            Name = Tips.Tables(0).Rows(Position)("Name")
            ShortDescription = Tips.Tables(0).Rows(Position)("ShortDescription")
            LongDescription = Tips.Tables(0).Rows(Position)("LongDescription")
            Link = Tips.Tables(0).Rows(Position)("Link")
            'Dynamically resize height of this label
            Dim graphic As Graphics = CreateGraphics()
            Dim sizef As SizeF
            sizef = graphic.MeasureString(ShortDescription, lblShortDesc.Font, New Size(lblShortDesc.Size.Width, 0), Nothing)
            graphic.Dispose()
            lblShortDesc.Height = sizef.Height
            lblName.Text = Tips.Tables(0).Rows(Position)("Name")
            lblShortDesc.Text = ShortDescription
            ' The More link appears when either column has text, so a row with both empty offers
            ' no More link.
            If LongDescription.Length > 0 OrElse Link.Length > 0 Then
                lnkMore.Visible = True
            Else
                lnkMore.Visible = False
            End If
        End If
    End Sub

    Private Sub btnLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLeft.Click
        Position = Position - 1
        ' Stepping back from the first tip wraps to the last one.
        If Position < 0 Then Position = Tips.Tables(0).Rows.Count - 1
        RefreshTip()
    End Sub

    Private Sub btnRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRight.Click
        Position = Position + 1
        ' Stepping past the last tip wraps to the first one.
        If Position >= Tips.Tables(0).Rows.Count Then Position = 0
        RefreshTip()
    End Sub

    Private Sub lnkBuyNow_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkBuyNow.LinkClicked
        System.Diagnostics.Process.Start("https://store.example/product.aspx?id=423")
    End Sub

    Private Sub LeftNavControl_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        RefreshTip()
    End Sub

    Private Sub lnkMore_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkMore.LinkClicked
        Dim link As String = Tips.Tables(0).Rows(Position)("Link")
        ' A link that does not start with "http" is ignored and the click does nothing.
        If link.StartsWith("http") Then
            System.Diagnostics.Process.Start(link)
        End If
    End Sub

End Class
