/*
 * Registers how a Spider is created, seeds three URLs, attaches a progress printer and an abort
 * check that always answers 0, crawls until CrawlNext returns 0, prints each spidered URL by
 * index, then detaches both handlers.
 */
using System;
using SPIDERXLib;
using SpiderStub;

/// <summary>
/// Crawls a few pages with the Spider component and prints its progress and the spidered URLs.
/// </summary>
internal static class Program
{
    private static void Main()
    {
        // Must run before new Spider(), because it installs the callback that creates the
        // component.
        SpiderComponent.Register();
        Spider spider = new Spider();
        spider.Initialize("www.example.com");
        spider.AddUnspidered("http://www.example.com/");
        spider.AddUnspidered("http://www.example.com/about.html");
        spider.AddUnspidered("http://www.example.com/contact.html");

        _ISpiderEvents_Event events = SpiderComponent.Events(spider);
        _ISpiderEvents_PercentDoneEventHandler percentDone = pctDone => Console.WriteLine("PercentDone: " + pctDone);
        _ISpiderEvents_AbortCheckEventHandler abortCheck = (out int abort) => abort = 0;
        events.PercentDone += percentDone;
        events.AbortCheck += abortCheck;

        int crawled = 0;
        // Each call moves one URL to the spidered list and reports progress; with three URLs the
        // handler prints 33, 66 and 100.
        while (spider.CrawlNext() != 0)
        {
            crawled++;
        }
        for (int i = 0; i < crawled; i++)
        {
            Console.WriteLine("Spidered: " + spider.GetSpideredUrl(i));
        }

        // Removing the last remaining sink releases the provider's connection point.
        events.PercentDone -= percentDone;
        events.AbortCheck -= abortCheck;
    }
}
