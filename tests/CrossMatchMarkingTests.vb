Imports System.Net
Imports System.Net.Http
Imports System.Text
Imports System.Text.RegularExpressions

' The page's jobs, through the site that ./run.sh test starts (its URL in SITE_URL), on the sample rows of schema.sql.
Public Class CrossMatchMarkingTests

    ' A browser: its session cookie and the page it shows.
    Private Class Browser
        ''' <summary>
        ''' Each Browser has its own CookieContainer and so its own session. An unset SITE_URL makes
        ''' the Uri constructor throw.
        ''' </summary>
        Private ReadOnly client As New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer()}) With {
            .BaseAddress = New Uri(Environment.GetEnvironmentVariable("SITE_URL"))}
        ''' <summary>
        ''' Html holds the last page fetched or posted, and PostBack takes its hidden fields from
        ''' it, so calls must follow the page in order.
        ''' </summary>
        Public Html As String

        Public Sub New(Optional ByVal hoCode As String = "H1")
            ' Nothing skips sign-in and leaves the browser without a session. Otherwise HttpClient
            ' follows the sign-in redirect, so Html is already the marking page.
            If hoCode IsNot Nothing Then Html = client.GetStringAsync("SignIn.axd?UserCode=U001&HoCode=" & hoCode).Result
        End Sub

        Public Function Open(ByVal path As String) As String
            Html = client.GetStringAsync(path).Result
            Return Html
        End Function

        ' Posts the form back as __doPostBack(target) does, with the page's inputs and the given changes.
        Public Function PostBack(ByVal target As String, ParamArray ByVal changes() As String) As String
            Dim form As New Dictionary(Of String, String)
            ' The pattern collects only inputs whose name comes before their value, and it skips
            ' buttons and checkboxes so that no other click or box is posted. Values are
            ' HTML-decoded because the page writes them encoded, for example &amp; as &.
            For Each input As Match In Regex.Matches(Html, "<input (?![^>]*type=""(button|checkbox)"")[^>]*name=""([^""]+)""[^>]*value=""([^""]*)""")
                form(input.Groups(2).Value) = WebUtility.HtmlDecode(input.Groups(3).Value)
            Next
            form("__EVENTTARGET") = target
            ' changes holds name/value pairs, for example ("txtBloodBag", "BAG101"). Pairs
            ' overwrite the scraped values, and an odd count throws on the last name.
            For i = 0 To changes.Length - 1 Step 2
                form(changes(i)) = changes(i + 1)
            Next
            ' Every postback goes to CrossMatchMarking.aspx, whichever path was opened.
            Html = client.PostAsync("CrossMatchMarking.aspx", New FormUrlEncodedContent(form)).Result.Content.ReadAsStringAsync().Result
            Return Html
        End Function

        ' The postback target of the first link that follows the text.
        Public Function LinkAfter(ByVal text As String) As String
            ' Singleline lets the lazy .*? cross lines up to the nearest __doPostBack after the
            ' text, whose target sits between the encoded quotes. When the text is absent, this
            ' returns an empty string.
            Return Regex.Match(Html, Regex.Escape(text) & ".*?__doPostBack\(&#39;([^&]+)&#39;", RegexOptions.Singleline).Groups(1).Value
        End Function

        Public Function ConfirmCancel(ByVal slno As String) As String
            ' Calls the page method with a JSON body, and ASP.NET wraps its result as {"d":...}.
            Return client.PostAsync("CrossMatchMarking.aspx/ConfirmCancel", New StringContent("{""Slno"":""" & slno & """}", Encoding.UTF8, "application/json")).Result.Content.ReadAsStringAsync().Result
        End Function

        Public Function OpenRequest(ByVal requestCode As String) As String
            Return PostBack(LinkAfter(requestCode))
        End Function

        Public Function MarkBag(ByVal bagNo As String) As String
            ' Sets both the textbox and the hidden bag number before clicking the mark button.
            Return PostBack("BtnMarkForCrossmatch", "txtBloodBag", bagNo, "hidBagno", bagNo)
        End Function
    End Class

    <Fact>
    Public Sub OpenPage_ListsTheHospitalsPendingRequests()
        ' The constructor signs in for H1 and lands on the page, so its Html is already the
        ' request list.
        Dim html = New Browser().Html
        Assert.Contains("<td>BR001</td><td>P1001</td>", html)
        Assert.Contains("<td>BR002</td><td>P1002</td>", html)
        Assert.Contains("SetDialog();", html)
        ' Without a session the page sends the browser to the sign-in form. H2 has no pending
        ' requests.
        Assert.Contains("name=""HoCode""", New Browser(Nothing).Open("CrossMatchMarking.aspx"))
        Assert.Contains("ShowError('Warning','No pending requests found ');", New Browser("H2").Html)
    End Sub

    <Fact>
    Public Sub OpenRequest_ShowsTheComponentAndThePatient()
        Dim html = New Browser().OpenRequest("BR002")
        For Each shown In {"PRBC&nbsp;-&nbsp;Packed Red Cells", ">350<", ">A+<", ">Days<", ">42<", "Mrs. Lakshmi Nair", "F/", "4 Hill View, Temple Rd &amp; Market Jn, Kochi", "value=""P1002""", "<td>BAG202</td>"}
            Assert.Contains(shown, html)
        Next
    End Sub

    <Fact>
    Public Sub MarkBag_SavesAndListsIt_OrSaysWhyNot()
        Dim page As New Browser()
        ' Marking before any request is open is refused. After BR001 is opened, an empty bag is
        ' refused, the first mark is saved, a repeat takes the "A" path and an unknown bag takes
        ' the "F" path.
        Assert.Contains("ShowError('Warning','Request not found')", page.MarkBag("BAG102"))
        page.OpenRequest("BR001")
        Assert.Contains("ShowError('Warning','Please select any blood bag ')", page.MarkBag(""))
        Dim html = page.MarkBag("BAG101")
        Assert.Contains("ShowError('Info','Data saved ')", html)
        Assert.Contains("<td>BAG101</td>", html)
        Assert.Contains("ShowError('Warning','Bag already added with this patient')", page.MarkBag("BAG101"))
        Assert.Contains("ShowError('Error','Failed to save crossmatch marking ')", page.MarkBag("BAG999"))
    End Sub

    <Fact>
    Public Sub CancelMarking_ConfirmedRemovesTheBag()
        Dim page As New Browser()
        page.OpenRequest("BR002")
        page.MarkBag("BAG201")
        ' The row's cancel link asks for confirmation in the browser and writes the slno to
        ' HidCancelSlno, which is read next.
        Assert.Contains("OpenCancel('BAG201');", page.PostBack(page.LinkAfter("<td>BAG201</td>")))
        Dim slno = Regex.Match(page.Html, "name=""HidCancelSlno""[^>]*value=""(\d+)""").Groups(1).Value
        ' A browser without a session gets "E". After the cancel, BtnShow no longer lists the bag,
        ' a second cancel finds no live marking and returns "F", and marking again succeeds
        ' because the duplicate check ignores cancelled rows.
        Assert.Equal("{""d"":""E""}", New Browser(Nothing).ConfirmCancel(slno))
        Assert.Equal("{""d"":""S""}", page.ConfirmCancel(slno))
        Assert.DoesNotContain("<td>BAG201</td>", page.PostBack("BtnShow"))
        Assert.Equal("{""d"":""F""}", page.ConfirmCancel(slno))
        Assert.Contains("ShowError('Info','Data saved ')", page.MarkBag("BAG201"))
    End Sub

    <Fact>
    Public Sub ShowBags_ListsThePatientsMarkedBags()
        ' BAG202 is already marked for P1002 in the sample rows, and the request view in the
        ' earlier test shows it too.
        Assert.Contains("<td>BAG202</td>", New Browser().PostBack("BtnShow", "txtPtno", "P1002"))
    End Sub

End Class
