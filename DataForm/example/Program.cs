// Filters an HTML file and a URL with the content-filter library:
//   mono DataForm.Example.exe page.html http://some.example/path
using System;
using System.IO;

/// <summary>
/// Reads the HTML file named first and calls DirtyWords.Init before any filtering. It then prints
/// the match count and filtered HTML for that page and the second argument's URL, the page with
/// pictures wiped out, and the cleaned URL.
/// </summary>
static class Program
{
    static int Main(string[] args)
    {
        if (args.Length < 2)
        {
            Console.WriteLine("usage: DataForm.Example.exe FILE.html URL");
            // Exit code 2 marks wrong usage, and 0 marks a finished run.
            return 2;
        }
        string html = File.ReadAllText(args[0]);
        DirtyWords.Init();
        TextFilterResult result = DirtyWords.TextFilter(html, args[1]);
        Console.WriteLine("matches: " + result.DirtyWordsMatchCount);
        Console.WriteLine("filtered html: " + result.ModifiedHtml);
        Console.WriteLine("without pictures: " + DirtyWords.CleanHtmlWipeOutPictures(html));
        Console.WriteLine("clean url: " + DirtyWords.CleanUrl(args[1]));
        return 0;
    }
}
