' An About dialog whose designer-visible properties store product, author, link and information
' text and push each value straight into a child control as it is set. On Load it builds the title
' and the "name vX.Y suffix" version line from Application.ProductName and ProductVersion, and
' puts the product name into the support and forum link captions. Clicking one of four links opens
' its stored URL through LaunchBrowser, which copies the URL to the clipboard and shows a message
' if the launch throws. The bottom link instead raises BottomLinkClicked, so the host decides what
' it does. Most setters write to controls directly, so the designer-created controls must exist
' before those setters run.
Imports System.ComponentModel

Namespace Forms
Public Class About
    Public Event ProductSupportLinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
    Public Event ProductForumLinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
    Public Event ProductWebsiteLinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
    Public Event PublisherWebsiteLinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)

    Public Event BottomLinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)

    Private ProductVersionLength As Integer = 4

    <Browsable(True), DefaultValue(GetType(Image), ""), Category(""), Description("")>
    Public Property ProductImage() As Image
        Get
            Return _productImage
        End Get
        Set(ByVal value As Image)
            _productImage = value
            ' The image is drawn by graTop; the field only keeps the value for the getter.
            graTop.Image = value
        End Set
    End Property
    Private _productImage As Image

    <Browsable(True), DefaultValue(14), Category(""), Description("")>
    Public Property ProductImageOffsetX() As Integer
        Get
            Return _productImageOffsetX
        End Get
        Set(ByVal value As Integer)
            _productImageOffsetX = value
            ' The offset is rebuilt from both fields, so setting X keeps the current Y, and the Y
            ' setter does the same for X.
            graTop.ImageOffset = New Point(_productImageOffsetX, _productImageOffsetY)
        End Set
    End Property
    Private _productImageOffsetX As Integer = 14

    <Browsable(True), DefaultValue(11), Category(""), Description("")>
    Public Property ProductImageOffsetY() As Integer
        Get
            Return _productImageOffsetY
        End Get
        Set(ByVal value As Integer)
            _productImageOffsetY = value
            graTop.ImageOffset = New Point(_productImageOffsetX, _productImageOffsetY)
        End Set
    End Property
    Private _productImageOffsetY As Integer = 11

    <Browsable(True), DefaultValue(""), Category(""), Description("")>
    Public Property AuthorName() As String
        Get
            Return _authorName
        End Get
        Set(ByVal value As String)
            ' Stored only. The Disclaimer setter reads it at the moment it runs, so AuthorName
            ' must be set first; changing it later does not update the disclaimer label.
            _authorName = value
        End Set
    End Property
    Private _authorName As String = ""

    <Browsable(True), DefaultValue(""), Category(""), Description("")>
    Public Property Disclaimer() As String
        Get
            Return _disclaimer
        End Get
        Set(ByVal value As String)
            _disclaimer = value
            ' Every %NAME% token is replaced with the current author name, e.g. "%NAME% is not
            ' liable" with AuthorName "Jo" shows "Jo is not liable". The stored value keeps the
            ' token, and value must not be Nothing.
            labDisclaimer.Text = value.Replace("%NAME%", _authorName)
        End Set
    End Property
    ''' <summary>
    ''' This default is not shown until the setter runs, because Load never writes labDisclaimer.
    ''' </summary>
    Private _disclaimer As String = "The software provided is provided 'as is' without any express or implied warranty of any kind. Under no circumstances will %NAME% be held liable for any direct, indirect, incidental, special, exemplary or consequential damages."

    <Browsable(True), DefaultValue(""), Category(""), Description("")>
    Public Property VersionSuffix() As String
        Get
            Return _versionSuffix
        End Get
        Set(ByVal value As String)
            _versionSuffix = value
            ' Uses the ProductVersionLength in effect when this runs. A setter that runs before
            ' Load therefore still uses 4, and Load later rebuilds the same text with the adjusted
            ' length.
            labFullNameVersion.Text = Application.ProductName & " v" & Application.ProductVersion.Substring(0, ProductVersionLength) & " " & value
        End Set
    End Property
    Private _versionSuffix As String = ""

    <Browsable(True), DefaultValue(""), Category(""), Description("")>
    Public Property CompilationDate() As String
        Get
            Return _compilationDate
        End Get
        Set(ByVal value As String)
            _compilationDate = value
            labCompilationDate.Text = value
        End Set
    End Property
    Private _compilationDate As String = ""

    <Browsable(True), DefaultValue(""), Category(""), Description("")>
    Public Property InformationHeader() As String
        Get
            Return _informationHeader
        End Get
        Set(ByVal value As String)
            _informationHeader = value
            grpInformation.Text = value
        End Set
    End Property
    Private _informationHeader As String = "Information"

    <Browsable(True), DefaultValue(""), Category(""), Description("")>
    Public Property Information() As String
        Get
            Return _information
        End Get
        Set(ByVal value As String)
            _information = value
            labInformation.Text = value
            ' Only a vbCrLf pair counts as multi-line. Text like "A" & vbCrLf & "B" aligns
            ' top-left, while a single line or a lone line feed stays centered. value must not be
            ' Nothing.
            If value.Contains(vbCrLf) Then
                labInformation.TextAlign = System.Drawing.ContentAlignment.TopLeft
            Else
                labInformation.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            End If
        End Set
    End Property
    Private _information As String = ""

    <Browsable(True), DefaultValue(""), Category(""), Description("")>
    Public Property ProductSupportText() As String
        Get
            Return _productSupportText
        End Get
        Set(ByVal value As String)
            _productSupportText = value
            ' The text may contain %PRODUCT%, but it is only replaced if it is set before Load
            ' runs.
            lnkProductSupport.Text = value
        End Set
    End Property
    Private _productSupportText As String = ""

    <Browsable(True), DefaultValue(""), Category(""), Description("")>
    Public Property ProductForumText() As String
        Get
            Return _productForumText
        End Get
        Set(ByVal value As String)
            _productForumText = value
            lnkProductForum.Text = value
        End Set
    End Property
    Private _productForumText As String = ""

    <Browsable(True), DefaultValue(""), Category(""), Description("")>
    Public Property ProductWebsiteText() As String
        Get
            Return _productWebsiteText
        End Get
        Set(ByVal value As String)
            _productWebsiteText = value
            lnkProductWebsite.Text = value
        End Set
    End Property
    ''' <summary>
    ''' Caption default only; the URL opened on click comes from ProductWebsiteLink, which defaults
    ''' to empty.
    ''' </summary>
    Private _productWebsiteText As String = "software.publisher.example"

    <Browsable(True), DefaultValue(""), Category(""), Description("")>
    Public Property PublisherWebsiteText() As String
        Get
            Return _publisherWebsiteText
        End Get
        Set(ByVal value As String)
            _publisherWebsiteText = value
            lnkPublisherWebsite.Text = value
        End Set
    End Property
    Private _publisherWebsiteText As String = "www.publisher.example"

    <Browsable(True), DefaultValue(""), Category(""), Description("")>
    Public Property ProductSupportLink() As String
        Get
            Return _productSupportLink
        End Get
        Set(ByVal value As String)
            ' The link properties only store the URL. Handlers read it at click time, so it can be
            ' changed at any point before the click, and an empty value makes the click do
            ' nothing.
            _productSupportLink = value
        End Set
    End Property
    Private _productSupportLink As String = ""

    <Browsable(True), DefaultValue(""), Category(""), Description("")>
    Public Property ProductForumLink() As String
        Get
            Return _productForumLink
        End Get
        Set(ByVal value As String)
            _productForumLink = value
        End Set
    End Property
    Private _productForumLink As String = ""

    <Browsable(True), DefaultValue(""), Category(""), Description("")>
    Public Property ProductWebsiteLink() As String
        Get
            Return _productWebsiteLink
        End Get
        Set(ByVal value As String)
            _productWebsiteLink = value
        End Set
    End Property
    Private _productWebsiteLink As String = ""

    <Browsable(True), DefaultValue(""), Category(""), Description("")>
    Public Property PublisherWebsiteLink() As String
        Get
            Return _publisherWebsiteLink
        End Get
        Set(ByVal value As String)
            _publisherWebsiteLink = value
        End Set
    End Property
    Private _publisherWebsiteLink As String = ""

    <Browsable(True), DefaultValue(""), Category(""), Description("")>
    Public Property BottomLinkText() As String
        Get
            Return _bottomLinkText
        End Get
        Set(ByVal value As String)
            _bottomLinkText = value
            lnkBottomLink.Text = value
            ' An empty text hides both the icon and the link, so setting BottomLinkImage alone
            ' never shows anything. Value must not be Nothing.
            picBottomLink.Visible = value.Length > 0
            lnkBottomLink.Visible = value.Length > 0
        End Set
    End Property
    Private _bottomLinkText As String = ""

    <Browsable(True), DefaultValue(GetType(Image), ""), Category(""), Description("")>
    Public Property BottomLinkImage() As Image
        Get
            Return _bottomLinkImage
        End Get
        Set(ByVal value As Image)
            _bottomLinkImage = value
            picBottomLink.Image = value
        End Set
    End Property
    Private _bottomLinkImage As Image

    <Browsable(True), DefaultValue(""), Category(""), Description("")>
    Public Property DisplayInformationGroupBox() As Boolean
        Get
            Return _displayInformationGroupBox
        End Get
        Set(ByVal value As Boolean)
            _displayInformationGroupBox = value
            ' Hides the whole group, including labInformation. Its text is still kept in the field
            ' and is rewritten by Load.
            grpInformation.Visible = value
        End Set
    End Property
    Private _displayInformationGroupBox As Boolean = True


    Private Sub About_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim AppTitle As String
        AppTitle = Application.ProductName
        ' While the form is open in the designer, the fixed placeholder replaces the host's
        ' product name in the title and the version line.
        If DesignMode Then AppTitle = "AppTitle"

        graTop.TextString = AppTitle

        ' Checks a fixed four characters whatever the current length. This runs before the version
        ' line below, so Load always shows the adjusted length.
        If Application.ProductVersion.Substring(0, 4).EndsWith(".") Then ProductVersionLength = 3

        ' Repeats the VersionSuffix setter's text, but with AppTitle, so the design-time
        ' placeholder also shows here.
        labFullNameVersion.Text = AppTitle & " v" & Application.ProductVersion.Substring(0, ProductVersionLength) & " " & _versionSuffix
        ' Only the text is rewritten here; the alignment chosen by the Information setter stays as
        ' it was.
        labInformation.Text = _information

        ' Replaces only the captions present at Load. A ProductSupportText or ProductForumText set
        ' afterwards keeps %PRODUCT% literally.
        lnkProductSupport.Text = lnkProductSupport.Text.Replace("%PRODUCT%", AppTitle)
        lnkProductForum.Text = lnkProductForum.Text.Replace("%PRODUCT%", AppTitle)

        graBottom.FlatStyle = System.Windows.Forms.FlatStyle.System
    End Sub

    Private Sub About_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

    End Sub

    Private Sub lnkBottomLink_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkBottomLink.LinkClicked
        ' sender and e are passed on unchanged, so the handler sees the link label and its clicked
        ' link.
        RaiseEvent BottomLinkClicked(sender, e)
    End Sub

    Private Sub lnkProductSupport_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkProductSupport.LinkClicked
        ' Passes the field rather than the caption, so the visible text and the opened address are
        ' independent.
        LaunchBrowser(_productSupportLink)
    End Sub

    Private Sub lnkProductForum_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkProductForum.LinkClicked
        LaunchBrowser(_productForumLink)
    End Sub

    Private Sub lnkProductWebsite_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkProductWebsite.LinkClicked
        LaunchBrowser(_productWebsiteLink)
    End Sub

    Private Sub lnkPublisherWebsite_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkPublisherWebsite.LinkClicked
        LaunchBrowser(_publisherWebsiteLink)
    End Sub

    ''' <summary>
    ''' Does nothing for Nothing or "". Otherwise it hands the URL to Process.Start, which opens it
    ''' with the program the system links to it. If that throws, the URL is put on the clipboard and
    ''' a message shows it together with the exception text.
    ''' </summary>
    Private Sub LaunchBrowser(ByVal url As String)
        If Not String.IsNullOrEmpty(url) Then
            Try
                Process.Start(url)
            Catch ex As Exception
                Try
                    ' A clipboard failure is swallowed here so that the message box below still
                    ' appears with the URL the user can copy by hand.
                    Clipboard.SetText(url)
                Catch
                End Try
                MessageBox.Show("There was an error while trying to launch your browser to view the " & _
                                "following link. The link has been copied to your clipboard so you can manually paste it into your browser." & vbCrLf & vbCrLf & _
                                "    URL: " & url & vbCrLf & "    Error: " & ex.Message, "Launch URL", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End If
    End Sub

End Class
End Namespace
