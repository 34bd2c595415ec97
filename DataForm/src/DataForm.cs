/*
 * Finds and masks words from a downloaded bad-word dictionary in HTML text and in URLs, and strips
 * pictures from HTML. The word list is fetched once and cached in static fields, and a URL-encoded
 * copy is derived from it on demand. CleanUrl uses the encoded list, while TextFilter uses the
 * plain list to count matches and to blank out the matches along with their surroundings. Init
 * must run before the first download so that concurrent downloads are serialized. Every step
 * writes progress or errors through contentlog, and failures are swallowed and reported through
 * each method's return value.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web;

/// <summary>
/// Result of TextFilter: the rewritten HTML and the total number of matches, which is -1 when
/// filtering failed.
/// </summary>
internal class TextFilterResult
{
    public string ModifiedHtml;
    public int DirtyWordsMatchCount;

    public TextFilterResult(string modifiedHtml, int dirtyWordsMatchCount)
    {
        ModifiedHtml = modifiedHtml;
        DirtyWordsMatchCount = dirtyWordsMatchCount;
    }
}

/// <summary>
/// All members are static, so the cached dictionaries and the mutex are shared by every caller in
/// the process.
/// </summary>
internal class DirtyWords
{
    public static bool Tracing = false;
    /// <summary>
    /// Cached dictionary, filled once by BadWordsUTF16 and returned on every later call.
    /// </summary>
    static string[] badWordsListUTF16 = null;
    /// <summary>
    /// Derived from the plain list and reset to null whenever a new plain list is downloaded, so it
    /// gets rebuilt from the fresh words.
    /// </summary>
    static string[] badWordsListUTF16UrlEncoded = null;
    /// <summary>
    /// Stays null until Init runs, and BadWordsUTF16 skips waiting while it is null.
    /// </summary>
    static System.Threading.Mutex permissionToGetDictionary = null;


    public DirtyWords()
    { }
    
    /// <summary>
    /// Creates the mutex that serializes the dictionary download; it must be called before
    /// concurrent callers reach BadWordsUTF16.
    /// </summary>
    public static void Init()
    {
        string lg = null;
        lg = "DirtyWords::Init " ;
        int debstage = 0;
        
        try
        {
            permissionToGetDictionary = new System.Threading.Mutex();
        }
        catch (Exception ex)
        {
            contentlog(lg + " debstage:" + debstage + " Error: " + ex.Message);
        }

    }

    public static string[] BadWordsUTF16() {
        string lg, res = null;
        System.Net.WebRequest req = null;
        System.Net.WebResponse resp = null;
        System.IO.StreamReader sr = null;
        bool haveMutex = false;

        lg = "DirtyWords::BadWordsUTF16 ";
        int debstage = 0;

        try
        {
            // Fast path with no locking once the cache is filled.
            if (badWordsListUTF16 != null)
                return badWordsListUTF16;

            // Only one caller downloads the dictionary; the others wait and reuse it.
            if (permissionToGetDictionary != null)
            {
                haveMutex = permissionToGetDictionary.WaitOne();
                // Checked again after the wait, because another caller may have finished the
                // download while this one was blocked.
                if (badWordsListUTF16 != null)
                {
                    if (haveMutex)
                        permissionToGetDictionary.ReleaseMutex();
                    return badWordsListUTF16;
                }
            }

            req = System.Net.WebRequest.Create("http://dictionary.example/GetInfo.aspx?InfoType=2&IArg1=4&IArg2=3");
            resp = req.GetResponse();
            sr = new System.IO.StreamReader(resp.GetResponseStream());
            res = sr.ReadToEnd();
            sr.Close();
            resp.Close();

            // The response is expected to look like "(w1|w2|...)" with possible trailing
            // whitespace. For example, "(a|b c)\n" becomes "a|b c" and then the array ["a", "b
            // c"].
            res = System.Text.RegularExpressions.Regex.Replace(res, "^\\(", "");
            res = System.Text.RegularExpressions.Regex.Replace(res, "\\)[\\s\\n]*$", "");

            badWordsListUTF16 = res.Split('|');
            badWordsListUTF16UrlEncoded = null;
            if (haveMutex)
                permissionToGetDictionary.ReleaseMutex();
            contentlog("Downloaded a new dictionary of bad words.");

            return badWordsListUTF16;
        }
        catch (Exception ex)
        {
            contentlog(lg + " debstage:" + debstage + " Error: " + ex.Message);
            if (sr != null)
                sr.Close();
            if (resp != null)
                resp.Close();
            // The mutex is released on failure as well, so waiting callers can retry, and the
            // method returns null.
            if (haveMutex)
                permissionToGetDictionary.ReleaseMutex();
        }

        return null;
    }

    /// <summary>
    /// Builds and caches the URL-encoded form of each word, with a space becoming "+", by way of
    /// BadWordsUTF16. It returns null if anything fails.
    /// </summary>
    public static string[] BadWordsListUTF16UrlEncoded()
    {
        string lg;
        List<string> lst = null;
        string[] badWords = null;

        lg = "DirtyWords::BadWordsListUTF16UrlEncoded ";
        int debstage = 0;

        try
        {
            if (badWordsListUTF16UrlEncoded != null)
                return badWordsListUTF16UrlEncoded;
            
            lst = new List<string>();
            badWords = BadWordsUTF16();
            for (int i = 0; i < badWords.Length; i++)
                lst.Add(HttpUtility.UrlEncode(badWords[i]));
            badWordsListUTF16UrlEncoded = lst.ToArray();
            contentlog("Made a new dictionary of encoded bad words.");

            return badWordsListUTF16UrlEncoded;
        }
        catch (Exception ex)
        {
            contentlog(lg + " debstage:" + debstage + " Error: " + ex.Message);
        }

        return null;
    }

    /// <summary>
    /// Returns the URL with each bad word replaced by a fixed token, an empty string when nothing
    /// matched, or null on error.
    /// </summary>
    public static string CleanUrl(string origUrl)
    {
        string lg, encodedWord, wordPattern, modifiedUrl, url, piece, cleanPiece, msg;
        string[] badWords;
        List<string> foundWords;
        string dirtyWordRegexPattern;
        System.Text.RegularExpressions.MatchCollection dirtyWordMatches;
        bool found;

        lg = "DirtyWords::CleanUrl ";
        int debstage = 0;
        try
        {
            modifiedUrl = origUrl;
            found = false;
            foundWords = new List<string>();
            badWords = BadWordsListUTF16UrlEncoded();
            for (int i = 0; i < badWords.Length; i++)
            {
                encodedWord = badWords[i];

                // UrlEncode turns "|" and "?" into lowercase "%7c" and "%3f" and leaves
                // parentheses alone, so restoring those two keeps the optional prefix and suffix
                // groups valid regex over encoded letters.
                wordPattern = HttpUtility.UrlEncode("(מ|ש|ה|ו|כ|ל|ב)?").Replace("%7c", "|").Replace("%3f", "?")
                    + System.Text.RegularExpressions.Regex.Escape(encodedWord).Replace("\\+", "(\\+|_|%20)")
                    + HttpUtility.UrlEncode("(s|es|יות|י|יים|ית|ים|ות)?").Replace("%7c", "|").Replace("%3f", "?");

                // The word must touch the start, the end, a non-word character other than "%", or
                // an escape %00–%8f, which encodes an ASCII byte. An escape such as %d7 that
                // starts a multi-byte letter does not count as a boundary. For example, with word
                // "foo+bar", in "?q=foo_bar" the "=" opens a match "=foo_bar" that runs to the
                // end.
                dirtyWordRegexPattern = "(^|[^\\w%]|%[0-8][0-9a-f])" + wordPattern + "([^\\w%]|%[0-8][0-9a-f]|$)";
                System.Text.RegularExpressions.Regex regex = new System.Text.RegularExpressions.Regex(dirtyWordRegexPattern,
                        System.Text.RegularExpressions.RegexOptions.IgnoreCase);
                dirtyWordMatches = regex.Matches(modifiedUrl);

                url = modifiedUrl;
                foreach (System.Text.RegularExpressions.Match m in dirtyWordMatches)
                {
                    piece = modifiedUrl.Substring(m.Index, m.Length);
                    // Only the word inside the matched piece is swapped, so the boundary
                    // characters around it survive.
                    cleanPiece = System.Text.RegularExpressions.Regex.Replace(piece, wordPattern, "x:cydeto", System.Text.RegularExpressions.RegexOptions.IgnoreCase);
                    // string.Replace changes every occurrence of this piece in the URL, not just
                    // the one at m.Index.
                    url = url.Replace(piece, cleanPiece);
                    contentlog("after                " + url);
                }

                // A word counts as found only if the URL text actually changed.
                if (url != modifiedUrl)
                {
                    found = true;
                    foundWords.Add(encodedWord);
                    modifiedUrl = url;
                }
            }

            if (found)
            {
                msg = "";
                foreach (string s in foundWords)
                    msg = msg + " " + s;
                // The log lines are URL-decoded so that the words and the URL appear readable.
                contentlog(HttpUtility.UrlDecode("Cleaned URL          " + origUrl + " found:" + msg));
                contentlog(HttpUtility.UrlDecode("The clean version is " + modifiedUrl));
                return modifiedUrl;
            }

            return "";
        }
        catch (Exception ex)
        {
            contentlog(lg + " debstage:" + debstage + " Error: " + ex.Message);
        }

        return null;
    }

    /// <summary>
    /// Returns the HTML with picture tags removed and image file references broken. It returns an
    /// empty string on error.
    /// </summary>
    public static string CleanHtmlWipeOutPictures(string origHtml)
    {
        string modifiedHtml, pathChar;
        string lg = null;

        lg = "DirtyWords::CleanHtmlWipeOutPictures ";
        int debstage = 0;
        try
        {
            modifiedHtml = origHtml;

            // Remove <img or <iframe elements.

            modifiedHtml = System.Text.RegularExpressions.Regex.Replace(modifiedHtml, @"\<img[^\<\>]*\>",
                    "", System.Text.RegularExpressions.RegexOptions.IgnoreCase);

            modifiedHtml = System.Text.RegularExpressions.Regex.Replace(modifiedHtml, @"\<iframe[^\<\>]*\>",
                    "", System.Text.RegularExpressions.RegexOptions.IgnoreCase);

            // Empties an inline data image assigned to .src in a script.
            modifiedHtml = System.Text.RegularExpressions.Regex.Replace(modifiedHtml, @"\.src='data:image[^']*'",
                    ".src=''", System.Text.RegularExpressions.RegexOptions.IgnoreCase);

            //don't absorb attribute >, ', ", @, #, ( , ).
            pathChar = "[^\\<\\>\"'&@#\\(\\)=\\|\\?\\s]";

            // The lazy path ends at the dot before the extension, and pathChar keeps it inside one
            // quoted or bracketed value. For example, "(pics/a.jpg)" becomes "(pics/a.not)". The
            // next two replacements do the same for double and single quotes.
            modifiedHtml = System.Text.RegularExpressions.Regex.Replace(modifiedHtml, @"\((?<path>" + pathChar + "+?\\.)(gif|jpg|png|bmp|jpeg)\\)",
                    "(${path}not)", System.Text.RegularExpressions.RegexOptions.IgnoreCase);

            modifiedHtml = System.Text.RegularExpressions.Regex.Replace(modifiedHtml, "\"(?<path>" + pathChar + "+?\\.)(gif|jpg|png|bmp|jpeg)\"",
                    "\"${path}not\"", System.Text.RegularExpressions.RegexOptions.IgnoreCase);

            modifiedHtml = System.Text.RegularExpressions.Regex.Replace(modifiedHtml, "'(?<path>" + pathChar + "+?\\.)(gif|jpg|png|bmp|jpeg)'",
                    "'${path}not'", System.Text.RegularExpressions.RegexOptions.IgnoreCase);

            return modifiedHtml;
        }
        catch (Exception ex)
        {
            contentlog(lg + " debstage:" + debstage + " Error: " + ex.Message);
        }

        return "";
    }

    /// <summary>
    /// Counts bad-word matches in the HTML and replaces them and their surrounding context with
    /// dashes. On error it returns the original HTML with a count of -1. The url argument is used
    /// only in the log line.
    /// </summary>
    public static TextFilterResult TextFilter(string origHtml, string url)
    {
        string newHtml = null;
        string lg = null;
        string[] badWords;
        List<string> foundBadWords;
        int dirtyWordCount;
        Dictionary<char, List<string>> wordsToStartWithLetter;
        Dictionary<string, bool> foundWord;
        bool startOfBadWord;
        string attributeChar, wordPattern, msg;
        System.Text.RegularExpressions.Regex r;
        System.Text.RegularExpressions.MatchCollection mc;

        lg = "DirtyWords::TextFilter ";

        int debstage = 0;
        try
        {
            DumpStringToFile(origHtml, "html to filter text");

            // Group the bad words by their first letter to speed up the scan.
            wordsToStartWithLetter = new Dictionary<char, List<string>>();
            badWords = BadWordsUTF16();
            for (int i = 0; i < badWords.Length; i++)
            {
                string badWord = badWords[i];
                // Keys are upper-cased first letters, matching the upper-cased text that the scan
                // below uses for lookups.
                if (!wordsToStartWithLetter.ContainsKey(badWord.ToUpper()[0]))
                    wordsToStartWithLetter[badWord.ToUpper()[0]] = new List<string>();

                wordsToStartWithLetter[badWord.ToUpper()[0]].Add(badWord);
            }

            foundWord = new Dictionary<string, bool>();
            foreach (string badWord in badWords)
                foundWord[badWord] = false;

            // Quick scan: mark the bad words whose first part occurs somewhere in the text.
            string upperHtml = origHtml.ToUpper();
            for (int i = 0; i < upperHtml.Length; i++)
            {
                if (!wordsToStartWithLetter.ContainsKey(upperHtml[i]))
                    continue;

                foreach (string word in wordsToStartWithLetter[upperHtml[i]])
                {
                    string badWord = word.ToUpper();
                    // For a multi-word entry only the part before the first space is compared, so
                    // the scan marks candidates and the regex pass decides the real matches.
                    if (0 < badWord.IndexOf(' '))
                        badWord = badWord.Substring(0, badWord.IndexOf(' '));
                    startOfBadWord = true;
                    for (int j = 0; j < badWord.Length; j++)
                        if (i + j >= upperHtml.Length || badWord[j] != upperHtml[i + j])
                        {
                            startOfBadWord = false;
                            break;
                        }
                    // Every word of the group that starts at position i is marked, so a longer
                    // word is not hidden by a shorter one that begins it.
                    if (startOfBadWord)
                        foundWord[word] = true;
                }
            }

            newHtml = origHtml;

            //dirtyWordCount is cumulative
            dirtyWordCount = 0;

            foundBadWords = new List<string>();

            for (int k = 0; k < badWords.Length; k++)
            {
                string badWord = badWords[k];

                if (!foundWord[badWord])
                    continue;

                // This allows an optional one-letter prefix from a fixed set, lets a space in the
                // word match whitespace or "_" followed by an optional letter, and allows an
                // optional suffix from a fixed list, all between word boundaries. Regex.Escape
                // turns a space into "\ ", which is why that is the text being replaced.
                wordPattern = "\\b" + "[משהוכלב]?"
                    + System.Text.RegularExpressions.Regex.Escape(badWord).Replace("\\ ", "[\\s_][ה]?")
                    + "(s|es|יות|י|יים|ית|ים|ות)?"
                    + "\\b";

                r = new System.Text.RegularExpressions.Regex(wordPattern,
                    System.Text.RegularExpressions.RegexOptions.IgnoreCase);
                // Counting runs on the original HTML, so earlier replacements do not hide later
                // matches. Replacement runs on newHtml and leaves the marker "-xסx-".
                mc = r.Matches(origHtml);
                if (mc.Count > 0)
                {
                    //this string is displayed in the logfile
                    foundBadWords.Add(badWord + "(" + mc.Count + ")");

                    dirtyWordCount += mc.Count;
                    newHtml = System.Text.RegularExpressions.Regex.Replace(newHtml, wordPattern, "-xסx-",
                        System.Text.RegularExpressions.RegexOptions.IgnoreCase);
                }
            }

            // Blank out marked words inside attributes, then each marked word with up to five words around it.
            attributeChar =
                "([^\\<\\>\"'&@#\\(\\)=\\|\\?\\s]|_)";

            // The whole attribute, including its name and quotes, becomes "-----". For example,
            // title="a -xסx- b" becomes -----.
            newHtml = System.Text.RegularExpressions.Regex.Replace(newHtml,
                    "(?<before>(title|value)=[\"'][^\"']*)\\-xסx\\-(?<after>[^\"']*[\"'])", "-----");
            // The same is done for href, src or alt values, but only when the value holds nothing
            // but path characters around the marker.
            newHtml = System.Text.RegularExpressions.Regex.Replace(newHtml,
                    "(?<before>(href|src|alt)=[\"']" + attributeChar + "*)\\-xסx\\-(?<after>" + attributeChar + "*[\"'])", "-----");
            // The marker is replaced together with up to five words on each side. For example,
            // "one two -xסx- three" becomes "-----".
            newHtml = System.Text.RegularExpressions.Regex.Replace(newHtml,
                    "((\\w+[\\s\\-_,\\.]+){0,5}\\-xסx\\-([\\s\\-_,\\.]+\\w+){0,5})", "-----");

            msg = "";
            if (dirtyWordCount > 0)
            {
                foreach (string s in foundBadWords)
                    msg = msg + " " + s;
            }

            // The count is padded to three digits, for example 7 becomes "007".
            contentlog("Counted " + dirtyWordCount.ToString("D3") + " in URL   " + HttpUtility.UrlDecode(url) + " found:" + msg);

            DumpStringToFile(newHtml, "html after text filter");

            return new TextFilterResult(newHtml, dirtyWordCount);
        }
        catch (Exception ex)
        {
            contentlog(lg + " debstage:" + debstage + " Error: " + ex.Message);
        }

        return new TextFilterResult(origHtml, -1);
    }


    public static TextFilterResult TextFilter(string origHtml)
    {
        return TextFilter(origHtml, "unknown");
    }

    /// <summary>
    /// Appends a timestamped line to a log file in the common application data folder and writes a
    /// header line first if the file does not exist. It returns 0 on success or -1 on any error,
    /// which is never thrown.
    /// </summary>
    public static int contentlog(string s)
    {
        string fileName = null;
        System.IO.StreamWriter sw = null;

        try
        {
            fileName = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData)
                + @"\eWellavio\ContentFilter.log";

            if (!System.IO.File.Exists(fileName))
            {
                sw = System.IO.File.CreateText(fileName);

                sw.WriteLine(System.DateTime.Now.ToLocalTime().ToString("d MMM yyyy HH:mm:ss.fff : ") + "Starting Content Filter Log.");
                sw.Close();

            }


            sw = System.IO.File.AppendText(fileName);
            sw.WriteLine(System.DateTime.Now.ToLocalTime().ToString("d MMM yyyy HH:mm:ss.fff : ") + s);
            sw.Close();

            return 0;
        }
        catch (Exception)
        {
            return -1;
        }
    }


    /// <summary>
    /// Numbers the dump files in sequence for the life of the process.
    /// </summary>
    static private int lastStringDumpFilename = 0;
    /// <summary>
    /// Writes s to a new numbered file, such as "0001html to filter text.html" for the first dump.
    /// This happens only when Tracing is true and a marker file exists in the log folder; otherwise
    /// the method returns 0 without doing anything.
    /// </summary>
    public static int DumpStringToFile(string s, string type)
    {
        string fileName = null;
        System.IO.StreamWriter sw = null;

        try
        {
            if (!Tracing)
                return 0;
            if (!System.IO.File.Exists(System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData) + @"\eWellavio\12.txt"))
                return 0;

            contentlog("asked to dump:\n" + s);
            fileName = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData)
                + @"\eWellavio\" + (++lastStringDumpFilename).ToString("D4") + type + ".html";

            sw = System.IO.File.CreateText(fileName);
            sw.Write(s);
            sw.Close();

            return 0;
        }
        catch (Exception)
        {
            return -1;
        }
    }

}
