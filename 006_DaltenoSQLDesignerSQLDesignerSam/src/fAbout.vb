''' ------------------------------------------------------------------
''' <Class       Name="fAbout">
''' <Description Form to display 'About' data</Description>
''' </Class>
''' ------------------------------------------------------------------
Public Class fAbout
    Inherits System.Windows.Forms.Form

    ''' ------------------------------------------------------------------
    ''' <Sub        Name="btn_Close_Click" >
    ''' <Description>Close the "About" Form</Description>
    ''' <param name="sender" type="Object">sender of the click event</param>
    ''' <param name="e" type="EventArgs">Click Event args (Ignored)</param>
    ''' </Sub>
    ''' ------------------------------------------------------------------
    Private Sub btn_Close_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Close.Click
        ' Hide keeps this instance undisposed so it can be shown again.
        ' Setting DialogResult ends ShowDialog, which enables the owner again; under Mono a bare
        ' Hide leaves the owner disabled.
        Me.DialogResult = DialogResult.OK
        Me.Hide()
    End Sub

    ''' ------------------------------------------------------------------
    ''' <Sub        Name="fAbout_Load" >
    ''' <Description>Load the version information into the form.</Description>
    ''' <param name="sender" type="Object">sender of the click event</param>
    ''' <param name="e" type="EventArgs">Click Event args (Ignored)</param>
    ''' </Sub>
    ''' ------------------------------------------------------------------
    Private Sub fAbout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim appVer As String
        Dim winUIVer As String
        Dim engineVer As String

        appVer = Application.ProductVersion
        ' Any type defined in a library identifies its assembly; cQuery and uQueryPanel serve only
        ' to locate the engine and UI files.
        engineVer = GetFileVer(GetType(Engine.Query.cQuery).Assembly)
        winUIVer = GetFileVer(GetType(WinUI.uQueryPanel).Assembly)

        Me.lbl_Version.Text = "Sample App Version:" & appVer & vbCrLf & _
         "Engine.DLL Version:" & engineVer & vbCrLf & _
         "Win.UI.DLL Version:" & winUIVer
    End Sub

    Private Function GetFileVer(ByVal asm As System.Reflection.Assembly) As String
        Dim infs() As System.Reflection.AssemblyFileVersionAttribute
        Dim inf As System.Reflection.AssemblyFileVersionAttribute

        ' Reads the file version, not the assembly version, so the numbers shown can differ from
        ' the ones assemblies bind against. An assembly without the attribute gives an empty
        ' array.
        infs = asm.GetCustomAttributes(GetType(System.Reflection.AssemblyFileVersionAttribute), False)
        If Not infs Is Nothing AndAlso infs.Length > 0 Then
            inf = infs(0)
            Return inf.Version
        End If

        ' No file-version attribute yields an empty string, so the label shows nothing after that
        ' colon.
        Return String.Empty
    End Function

End Class
