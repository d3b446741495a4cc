' The currency and dashboard administration reached as the host does: created by ProgId, set up
' through BASE's settings, called late-bound. Profiles (made by another part) are written with plain SQL.
Public Class AdminTests

    ''' <summary>
    ''' The port comes from MARIADB_PORT when that variable is set and is 3307 otherwise. The
    ''' components get this string as Dsn_Fi and the Sql helper uses it too, so both reach one
    ''' database.
    ''' </summary>
    Private Shared ReadOnly Cs As String = "Server=127.0.0.1;Port=" & If(Environment.GetEnvironmentVariable("MARIADB_PORT"), "3307") & ";User ID=pay;Password=pay;Database=payment"
    ''' <summary>
    ''' The entity is 8 characters: "A" and the first 7 hex digits of a new GUID. xUnit builds a new
    ''' instance for each test, so each test works on an entity of its own and lists only its own
    ''' currencies.
    ''' </summary>
    Private ReadOnly m_strEntity As String = "A" & Guid.NewGuid().ToString("N").Substring(0, 7)

    Private Function NewComponent(ByVal p_strProgId As String) As Object
        ' CreateObject binds by ProgId at run time, so every member used on the result is resolved
        ' only when it is called.
        Dim l_oComp As Object = CreateObject(p_strProgId)
        ' The entity and connection are set before the component is returned, so every call a test
        ' makes runs against this test's entity.
        l_oComp.Entity_Name = m_strEntity
        l_oComp.Dsn_Fi = Cs
        l_oComp.Dsn_FiType = 3
        Return l_oComp
    End Function

    ''' <summary>
    ''' Each statement gets a connection of its own, and Finally closes it even when Execute throws.
    ''' </summary>
    Private Shared Sub Sql(ByVal p_strSql As String)
        Dim l_oCnx As New ADODB.Connection
        l_oCnx.Open(Cs)
        Try
            l_oCnx.Execute(p_strSql)
        Finally
            l_oCnx.Close()
        End Try
    End Sub

    Private Shared Function Tags(ByVal p_strXml As String, ByVal p_strTag As String) As String
        ' Each <tag>value</tag> is matched lazily and an optional CDATA wrapper is dropped; the
        ' values are joined with ";" in document order. For example,
        ' "<dev>EUR</dev><dev><![CDATA[USD]]></dev>" with "dev" gives "EUR;USD", and no match
        ' gives "". The tag goes into the pattern unescaped, so it must hold no regular-expression
        ' characters. Tags with attributes, and values spanning lines, are not matched.
        Dim l_oMatches = Text.RegularExpressions.Regex.Matches(p_strXml, "<" & p_strTag & ">(?:<!\[CDATA\[)?(.*?)(?:\]\]>)?</" & p_strTag & ">")
        Return String.Join(";", l_oMatches.Cast(Of Text.RegularExpressions.Match)().Select(Function(m) m.Groups(1).Value))
    End Function

    <Fact>
    Public Sub SavedCurrenciesAreListedPageByPageWithTheReference()
        Dim cur As Object = NewComponent("ADMIN.CURRENCY")
        cur.ImplSave("USD;EUR;GBP", "EUR")
        ' The second save keeps USD and GBP and adds CHF. The listing counts 4 currencies and CHF
        ' becomes the reference.
        cur.ImplSave("EUR;CHF", "CHF")
        ' Pages hold 3 currencies in alphabetical order: CHF, EUR and GBP are on page 1, and USD
        ' is alone on page 2.
        Dim page1 As String = cur.ImpList("3", "1")
        Assert.Equal("CHF;EUR;GBP", Tags(page1, "dev"))
        Assert.Equal("4", Tags(page1, "numelmnt"))
        Assert.Equal("CHF", Tags(page1, "devref"))
        Assert.Equal("USD", Tags(cur.ImpList("3", "2"), "dev"))
    End Sub

    <Fact>
    Public Sub OneRateIsChanged()
        Dim cur As Object = NewComponent("ADMIN.CURRENCY")
        cur.ImplSave("EUR;USD", "EUR")
        cur.ImplMdfRate("USD", "1.08125")
        ' Rates follow the currency order: 1 for the reference EUR, then the changed USD rate.
        Assert.Equal("1;1.08125", Tags(cur.ImpList("10", "1"), "cours"))
    End Sub

    <Fact>
    Public Sub SelectedThenAllCurrenciesAreDeleted()
        Dim cur As Object = NewComponent("ADMIN.CURRENCY")
        cur.ImplSave("EUR;GBP;USD", "EUR")
        ' The selection has the form "dev&dev=X": GBP and USD are deleted and EUR stays.
        cur.ImplDelDev("dev&dev=GBP&dev=USD", "", "", "")
        Assert.Equal("EUR", Tags(cur.ImpList("10", "1"), "dev"))
        cur.ImplSave("JPY;USD", "")
        ' Deleting all takes the count read from a fresh listing. USD, named in the second
        ' argument, is kept, while EUR and JPY are deleted.
        cur.ImplDelDev("", "dev&dev=USD", "ALL", Tags(cur.ImpList("10", "1"), "nb_ref_rq"))
        Assert.Equal("USD", Tags(cur.ImpList("10", "1"), "dev"))
    End Sub

    <Fact>
    Public Sub AProfilesDashboardAccessIsReplacedAndListed()
        Dim idPrf As String = New Random().Next(1, Integer.MaxValue).ToString()
        ' This component does not make profiles, so the row is written directly; the random id
        ' keeps runs apart.
        Sql("INSERT INTO PRF (IDPRF,VPNAME,PROFIL) VALUES (" & idPrf & ",'" & m_strEntity & "','Managers')")
        Dim dash As Object = NewComponent("ADMIN.DASHBOARD")
        dash.ImplSetAccess(idPrf, "2", "db&db=1&db=2&db=5", "", "", "")
        ' The second call replaces the first set, so only dashboards 2 and 3 remain, and 3, given
        ' as the second argument, is flagged as the default.
        dash.ImplSetAccess(idPrf, "3", "db&db=2&db=3", "", "", "")
        Dim lst As String = dash.ImplListAccess(idPrf)
        Assert.Contains("<idprf>" & idPrf & "</idprf><profil>Managers</profil>", lst)
        Assert.Equal("2;3", Tags(lst, "iddashboard"))
        Assert.Equal("0;1", Tags(lst, "isdefault"))
    End Sub

    <Fact>
    Public Sub AllOfAProfilesDashboardsLessTheRemovedOnesAreKept()
        Dim idPrf As String = New Random().Next(1, Integer.MaxValue).ToString()
        Dim dash As Object = NewComponent("ADMIN.DASHBOARD")
        dash.ImplSetAccess(idPrf, "1", "db&db=1&db=2&db=5", "", "", "")
        ' No PRF row is written here, yet access is stored and listed. Every dashboard but the
        ' removed 2 is kept, with 5 as the default.
        dash.ImplSetAccess(idPrf, "5", "", "db&db=2", "ALL", Tags(dash.ImplListAccess(idPrf), "nb_ref_rq"))
        Dim lst As String = dash.ImplListAccess(idPrf)
        Assert.Equal("1;5", Tags(lst, "iddashboard"))
        Assert.Equal("0;1", Tags(lst, "isdefault"))
    End Sub

    <Fact>
    Public Sub AProfileThatIsNoNumberIsRefused()
        ' Assert.Throws accepts exactly ApplicationException. A profile id that is not a number
        ' puts code 50200 in the message.
        Dim ex = Assert.Throws(Of ApplicationException)(Sub() NewComponent("ADMIN.DASHBOARD").ImplListAccess("Managers"))
        Assert.Contains("[ 50200 ]", ex.Message)
    End Sub

End Class
