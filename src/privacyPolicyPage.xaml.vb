' On each navigation to the page, reads PrivacyPolicy.xml and shows its Title and Contents text in
' two text blocks.
Imports System.Xml.Linq
Imports Windows.UI.Xaml.Controls
Imports Windows.UI.Xaml.Navigation

Public NotInheritable Partial Class privacyPolicyPage
    Inherits Page

    Protected Overrides Sub OnNavigatedTo(ByVal e As NavigationEventArgs)
        MyBase.OnNavigatedTo(e)


        Dim xmlDoc = XElement.Load("PrivacyPolicy.xml")
        ' Title読込み
        titleTextBlock.Text = xmlDoc.Descendants("Title").Value
        ' Contents読込み
        For Each txt In xmlDoc.Descendants("Contents")
            ' Each pass replaces the text, so only the last Contents element is shown.
            privacyPolicyTextBlock.Text = txt.Value
        Next
    End Sub
End Class
