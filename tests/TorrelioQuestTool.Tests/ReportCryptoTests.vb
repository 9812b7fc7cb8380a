Imports System.Reflection
Imports System.Windows.Forms
Imports Torrelio.Activation
Imports Torrelio.QuestTool
Imports Torrelio.QuestTool.Reporting

''' <summary>
''' The template crypto of the reports, the helpers' rules the jobs rest on, and the resources
''' the forms read.
''' </summary>
<Collection("Program")>
Public Class ReportCryptoTests

    ''' <summary>Encrypts a file as a shipped template is, with ReportGenerator's own key helpers.</summary>
    Private Shared Sub encryptTemplate(plain As String, encrypted As String, key As String, iv As String)
        Dim flags = BindingFlags.NonPublic Or BindingFlags.Static
        Dim generator = GetType(ReportGenerator)
        Dim action = [Enum].ToObject(generator.GetNestedType("CryptoAction", BindingFlags.NonPublic), 1) ' ActionEncrypt
        generator.GetMethod("EncryptDecryptFile", flags).Invoke(Nothing, {plain, encrypted,
            generator.GetMethod("CreateKey", flags).Invoke(Nothing, {key}), generator.GetMethod("CreateIV", flags).Invoke(Nothing, {iv}), action})
    End Sub

    <Fact>
    Public Sub EncryptedTemplatesDecryptWithTheKeyOfTheirReport()
        Dim plain = Path.Combine(Path.GetTempPath(), "unit-template-" & Guid.NewGuid().ToString("N"))
        Dim content = Enumerable.Range(0, 5000).Select(Function(i) CByte(i * 7 Mod 251)).ToArray()
        IO.File.WriteAllBytes(plain, content)
        ' Word templates (.syw) with the key the Word report uses, PowerPoint templates (.syp) with the PowerPoint report's
        For Each template In {New With {.Ext = ".syw", .Key = "<TEMPLATE_CRYPTO_KEY>", .IV = "<TEMPLATE_CRYPTO_IV>"},
                              New With {.Ext = ".syp", .Key = "<ENCRYPTION_KEY>", .IV = "<ENCRYPTION_IV>"}}
            Dim encrypted = plain & template.Ext, decrypted As String = Nothing
            Try
                encryptTemplate(plain, encrypted, template.Key, template.IV)
                Assert.NotEqual(content, IO.File.ReadAllBytes(encrypted).Take(content.Length))
                decrypted = ReportGenerator.getDecrypt(encrypted)
                Assert.Equal(content, IO.File.ReadAllBytes(decrypted))
            Finally
                IO.File.Delete(encrypted)
                If decrypted IsNot Nothing Then IO.File.Delete(decrypted)
            End Try
        Next
        IO.File.Delete(plain)
    End Sub

    <Fact>
    Public Sub ActivationClientIdIsRefusedOnceTampered()
        Dim id = QCrypt.generateClientID(New Date(2024, 5, 14, 10, 30, 0))
        Assert.True(QCrypt.validateClientID(id))
        Assert.StartsWith("20240514103000", id)
        Dim changed = id.Substring(0, 16) & If(id(16) = "A"c, "B", "A") & id.Substring(17)
        Assert.False(QCrypt.validateClientID(changed))
        Assert.False(QCrypt.validateClientID("20241314103000" & id.Substring(14)))
        Assert.False(QCrypt.validateClientID(id & "0"))
        Assert.False(QCrypt.validateClientID(Nothing))
        ' the server's answer is read with the client id as key
        Assert.Equal("Valid activation.", QCrypt.DecryptTripleDES(QCrypt.EncryptTripleDES("Valid activation.", id), id))
    End Sub

    <Fact>
    Public Sub FormsAndMyResourcesReadTheirResources()
        ProgramFixture.Run(Sub()
                               Using form As New ProxyForm()
                                   Assert.Equal("Proxy settings", form.Text)
                                   Assert.Equal("Port:", form.LlbPort.Text)
                                   Assert.True(form.txtPassword.UseSystemPasswordChar)
                                   Assert.Equal(New TableLayoutPanelCellPosition(1, 6), form.tableLayoutMain.GetCellPosition(form.txtPort))
                                   Assert.Equal(110.0F, form.tableLayoutMain.ColumnStyles(0).Width)
                               End Using
                           End Sub)
        Assert.Equal("Do you want to save the changes to the assessment?", Torrelio.QuestTool.My.Resources.Resources.msgQuestionSaveAssessment)
        Dim image = Torrelio.QuestTool.My.Resources.Resources.back
        Assert.True(image.Width > 0 AndAlso image.Height > 0)
    End Sub
End Class
