// The dictionary ("bad phrase", "badword", "חזיר") comes from the stand-in server's words.txt,
// reached through http_proxy, as test.sh runs it. "bad phrase" comes first, and its first word
// begins "badword".
using System.Linq;
using Xunit;

public class DirtyWordsTests
{
    /// <summary>
    /// The static constructor calls Init once, before the first test of this class runs, so every
    /// test sees the downloaded dictionary.
    /// </summary>
    static DirtyWordsTests() { DirtyWords.Init(); }

    [Fact]
    public void DictionaryIsDownloadedAndUrlEncoded()
    {
        // Entries are expected in the order words.txt gives them.
        Assert.Equal(new[] { "bad phrase", "badword", "חזיר" }, DirtyWords.BadWordsUTF16());
        // The encoded list is expected to write a space as '+' and each UTF-8 byte of a word as a
        // lowercase %xx escape.
        Assert.Contains("bad+phrase", DirtyWords.BadWordsListUTF16UrlEncoded());
        Assert.Contains("%d7%97%d7%96%d7%99%d7%a8", DirtyWords.BadWordsListUTF16UrlEncoded());
    }

    [Fact]
    public void TextFilterCountsAndBlanksWords()
    {
        var r = DirtyWords.TextFilter("<p>one badword here</p><b>clean</b>", "http://a.example/");
        Assert.Equal(1, r.DirtyWordsMatchCount);
        // The paragraph's whole text, not just the word, is expected to become one marker, while
        // the clean <b> element stays as it was.
        Assert.Equal("<p>-----</p><b>clean</b>", r.ModifiedHtml);
    }

    [Fact]
    public void TextFilterTakesHebrewPrefixesAndPluralSuffixes()
    {
        // This call passes the HTML alone, and the four paragraphs are expected to give three
        // matches.
        Assert.Equal(3, DirtyWords.TextFilter("<p>והחזיר</p><p>החזיר</p><p>חזירים</p><p>badwords</p>").DirtyWordsMatchCount);
    }

    [Fact]
    public void TextFilterKeepsWordBoundaries()
    {
        var r = DirtyWords.TextFilter("<p>xbadwordy</p>");
        // A dictionary word buried inside a longer word is not a match, so the HTML comes back
        // unchanged.
        Assert.Equal(0, r.DirtyWordsMatchCount);
        Assert.Equal("<p>xbadwordy</p>", r.ModifiedHtml);
    }

    [Fact]
    public void MarkerSpreadsOverUpToFiveWordsEachSide()
    {
        var r = DirtyWords.TextFilter("<p>a1 a2 a3 a4 a5 a6 badword b1 b2 b3 b4 b5 b6</p>");
        // The words a2 to a6 and b1 to b5, five on each side, vanish with the word into one
        // marker, while a1 and b6 stay.
        Assert.Equal("<p>a1 ----- b6</p>", r.ModifiedHtml);
    }

    [Fact]
    public void MultiWordEntryAndAttributes()
    {
        var r = DirtyWords.TextFilter("<img title=\"a bad phrase b\"><a href='x/badword.html'>k</a>");
        Assert.Equal(2, r.DirtyWordsMatchCount);
        // A hit inside a tag is expected to replace that whole attribute, with its name and
        // quotes, by the marker, which gives a count of 2.
        Assert.Equal("<img -----><a ----->k</a>", r.ModifiedHtml);
    }

    [Fact]
    public void FailureGivesMinusOne()
    {
        // A null HTML string is expected to give a count of -1 rather than an exception.
        Assert.Equal(-1, DirtyWords.TextFilter(null, "u").DirtyWordsMatchCount);
    }

    [Fact]
    public void CleanUrlReplacesWordsAndCleanUrlGivesEmpty()
    {
        // A path segment or query value holding a word or its plural is expected to become
        // x:cydeto.
        Assert.Equal("http://s.example/x:cydeto/p?q=x:cydeto", DirtyWords.CleanUrl("http://s.example/badword/p?q=badwords"));
        // The '+'-joined form of a multi-word entry is expected to match as well.
        Assert.Equal("http://s.example/x:cydeto", DirtyWords.CleanUrl("http://s.example/bad+phrase"));
        // A word glued into a longer path segment makes CleanUrl answer an empty string instead of
        // a rewritten URL.
        Assert.Equal("", DirtyWords.CleanUrl("http://s.example/badwordy/ok"));
    }

    [Fact]
    public void CleanHtmlWipesOutPictures()
    {
        string html = "<img src=\"a.png\"><iframe src=x></iframe><div style=\"background:url(b.GIF)\"></div><a href='c.jpeg'>";
        // The img and iframe opening tags are expected to be dropped, and picture extensions,
        // matched regardless of case, to become .not.
        Assert.Equal("</iframe><div style=\"background:url(b.not)\"></div><a href='c.not'>", DirtyWords.CleanHtmlWipeOutPictures(html));
        // An inline data: image URL inside a script is expected to be emptied.
        Assert.Equal("<script>i.src='';</script>", DirtyWords.CleanHtmlWipeOutPictures("<script>i.src='data:image/png;base64,iVBORw0KGgo=';</script>"));
    }
}
