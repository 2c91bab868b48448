Imports System.IO
Imports System.Xml
Imports Xunit

Public Class XMLConnecterTests
    Implements IDisposable

    ''' <summary>
    ''' Field initializers run before the constructor body, so this captures the folder in use
    ''' before the test switches away.
    ''' </summary>
    Private ReadOnly previousFolder As String = Environment.CurrentDirectory

    Public Sub New()
        ' xUnit builds a new instance per test, so each test works in its own empty temporary
        ' folder, where the relative expert.config it writes is the file XMLConnecter must change.
        Environment.CurrentDirectory = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))).FullName
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.CurrentDirectory = previousFolder
    End Sub

    <Fact>
    Public Sub ChangePriceSettingCreatesThenUpdatesFlagPrice()
        File.WriteAllText("expert.config", "<config><Other>1</Other></config>")
        XMLConnecter.ChangePriceSetting("1")
        XMLConnecter.ChangePriceSetting("0")
        Dim doc As New XmlDocument
        doc.Load("expert.config")
        ' FlagPrice is appended once by the first call and updated in place by the second, leaving
        ' the other elements untouched.
        Assert.Equal("<config><Other>1</Other><FlagPrice>0</FlagPrice></config>", doc.OuterXml)
    End Sub

    <Fact>
    Public Sub ChangeExpertConfigAddsCommentedElementAndUpdatesExisting()
        File.WriteAllText("expert.config", "<config>" & vbCrLf & "  <Name>山田　太郎</Name>" & vbCrLf & "</config>")
        XMLConnecter.ChangeExpertConfig("Office", "店舗", "本店")
        ' A new key goes before the closing tag, after a blank line and a comment holding its
        ' description. The ideographic space in the existing name comes back as two plain spaces.
        Assert.Equal("<config>" & vbCrLf & "  <Name>山田  太郎</Name>" & vbCrLf & vbCrLf &
                     "  <!-- 店舗 -->" & vbCrLf & "  <Office>本店</Office>" & vbCrLf & "</config>", File.ReadAllText("expert.config"))
        XMLConnecter.ChangeExpertConfig("Name", "名前", "佐藤")
        Assert.Contains("  <Name>佐藤</Name>", File.ReadAllText("expert.config"))
        Assert.DoesNotContain("名前", File.ReadAllText("expert.config"))
    End Sub
End Class
