' Looks up dictionary entries for words that begin with the text typed into dicTextBox, using a
' public dictionary web service over HTTP, and shows them in GridView1. okButton_Click first sends
' a search query for up to 20 headwords. It then fetches each hit by ItemID, one request at a
' time, and collects the headword and meaning into dicInfo objects. Before parsing, namespace
' declarations are removed from the XML by exact string replacement, so that XML axis queries with
' unqualified names can match.
Imports System.Net.Http
Imports System.Xml
Imports System.Xml.Linq
Imports Windows.Foundation
Imports Windows.Foundation.Collections
Imports Windows.UI.Popups
Imports Windows.UI.Xaml
Imports Windows.UI.Xaml.Controls
Imports Windows.UI.Xaml.Controls.Primitives
Imports Windows.UI.Xaml.Data
Imports Windows.UI.Xaml.Input
Imports Windows.UI.Xaml.Media
Imports Windows.UI.Xaml.Navigation

''' <summary>
''' 単独で使用できる空白ページまたはフレーム内に移動できる空白ページ。
''' </summary>
Public NotInheritable Class MainPage
    Inherits Page


    Protected Overrides Sub OnNavigatedTo(e As NavigationEventArgs)

    End Sub

    Private Async Sub okButton_Click(sender As Object, e As RoutedEventArgs) Handles okButton.Click
        ' When the box is empty, focus returns to the box instead of searching.
        If dicTextBox.Text <> String.Empty Then
            Dim url As String = "http://public.dejizo.jp/NetDicV09.asmx/SearchDicItemLite?Dic=EdictJE&Word={0}&Scope=HEADWORD&Match=STARTWITH&Merge=AND&Prof=XML&PageSize=20&PageIndex=0"
            ' Percent-encodes the typed text so that Japanese characters and spaces survive in the
            ' query string; for example, a space becomes %20.
            Dim searchUrl = String.Format(url, Uri.EscapeDataString(dicTextBox.Text))

            Dim failed As Boolean = False
            Try
                Dim xml As String
                Dim httpClient As HttpClient = New HttpClient()
                xml = Await httpClient.GetStringAsync(searchUrl)

                ' The replacement matches only this exact root tag text; if the tag arrives in any
                ' other form, the default namespace stays and the unqualified ...<ItemCount> and
                ' ...<DicItemTitle> queries find nothing.
                xml = xml.Replace("<SearchDicItemResult xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" xmlns:xsd=""http://www.w3.org/2001/XMLSchema"" xmlns=""http://btonic.est.co.jp/NetDic/NetDicV09"">", "<SearchDicItemResult >")

                Dim xmlXDoc As XElement = XElement.Parse(xml)

                ' A count of "0" returns early, before GridView1 is touched, so any earlier
                ' results stay on screen.
                If xmlXDoc...<ItemCount>.Value = "0" Then
                    Dim dialog As MessageDialog = New MessageDialog("該当する単語がありません。")
                    Await dialog.ShowAsync()
                    Return
                End If

                Dim result As List(Of dicInfo) = New List(Of dicInfo)
                ' One awaited request per hit, run in sequence; PageSize=20 in the search URL caps
                ' the number of hits.
                For Each word As XElement In xmlXDoc...<DicItemTitle>

                    Dim itemId As String = word.Element("ItemID").Value

                    Dim uri2 As String = "http://public.dejizo.jp/NetDicV09.asmx/GetDicItemLite?Dic=EdictJE&Item={0}&Loc=&Prof=XML"
                    Dim itemUrl = String.Format(uri2, itemId)

                    Dim xml2 As String
                    Dim httpClient2 As HttpClient = New HttpClient()
                    xml2 = Await httpClient2.GetStringAsync(itemUrl)
                    xml2 = xml2.Replace("<GetDicItemResult xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" xmlns:xsd=""http://www.w3.org/2001/XMLSchema"" xmlns=""http://btonic.est.co.jp/NetDic/NetDicV09"">", "<GetDicItemResult>")
                    ' Also strips the inner div's xml:space and empty xmlns so the div path below
                    ' matches.
                    xml2 = xml2.Replace("<div class=""NetDicBody"" xml:space=""preserve"" xmlns="""">", "<div>")
                    Dim xmlXDoc2 As XElement = XElement.Parse(xml2)

                    ' Each ... query takes the value of the first matching descendant: the first
                    ' span is the headword, and Body/div/div holds the meaning text.
                    Dim 漢字 As String = xmlXDoc2...<span>.Value
                    Dim 意味 As String = xmlXDoc2...<Body>.<div>.<div>.Value

                    result.Add(New dicInfo With {.英文 = 漢字, .意味 = 意味})

                Next

                GridView1.ItemsSource = result
            Catch ex As Exception
                ' A failure at any point, in the search or in any item request, skips the
                ' ItemsSource assignment, so the grid keeps its previous contents and one dialog
                ' is shown after the Try block.
                failed = True
            End Try
            If failed Then Await New MessageDialog("検索に失敗しました。").ShowAsync()
        Else
            dicTextBox.Focus(Windows.UI.Xaml.FocusState.Pointer)
        End If

    End Sub

End Class
''' <summary>
''' One result row, holding the headword in 英文 and the meaning text in 意味.
''' </summary>
Public Class dicInfo
    Public Property 英文 As String
    Public Property 意味 As String
End Class
