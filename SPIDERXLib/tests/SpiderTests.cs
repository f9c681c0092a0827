/*
 * Each test gets a freshly registered, initialized Spider and its event provider. The tests check
 * crawl order, events reaching and answering the component, one sink per subscription with the
 * last removal releasing the connection point, and Dispose detaching every sink.
 */
using System;
using System.Collections.Generic;
using System.Reflection;
using System.Runtime.InteropServices;
using SPIDERXLib;
using SpiderStub;
using Xunit;

public class SpiderTests : IDisposable
{
    private readonly List<int> percents = new List<int>();
    private readonly Spider spider;
    private readonly _ISpiderEvents_Event events;

    public SpiderTests()
    {
        SpiderComponent.Register();
        this.spider = new Spider();
        this.spider.Initialize("www.example.com");
        this.events = SpiderComponent.Events(this.spider);
    }

    /// <summary>
    /// This also runs after a test that already disposed the provider; Finalize then finds no
    /// connection point and does nothing.
    /// </summary>
    public void Dispose()
    {
        ((IDisposable)this.events).Dispose();
    }

    private void OnPercentDone(int pctDone)
    {
        this.percents.Add(pctDone);
    }

    private void AddUrls(int count)
    {
        for (int i = 0; i < count; i++)
        {
            this.spider.AddUnspidered("http://www.example.com/" + i);
        }
    }

    [Fact]
    public void CrawlReturnsTheAddedUrlsInOrderThenZero()
    {
        Assert.True(Marshal.IsComObject(this.spider));
        this.AddUrls(3);
        Assert.Equal(new[] { 1, 1, 1, 0 }, new[] { this.spider.CrawlNext(), this.spider.CrawlNext(), this.spider.CrawlNext(), this.spider.CrawlNext() });
        Assert.Equal(new[] { "http://www.example.com/0", "http://www.example.com/1", "http://www.example.com/2" },
            new[] { this.spider.GetSpideredUrl(0), this.spider.GetSpideredUrl(1), this.spider.GetSpideredUrl(2) });
    }

    [Fact]
    public void PercentDoneReachesItsHandlerAndAbortCheckAnswersTheComponent()
    {
        this.AddUrls(2);
        this.events.PercentDone += this.OnPercentDone;
        // The PercentDone sink has no AbortCheck handler, so it answers 0 and the crawl goes on.
        Assert.Equal(1, this.spider.CrawlNext());
        // With two URLs the first crawl reports (0+1)*100/2 = 50.
        Assert.Equal(new[] { 50 }, this.percents);

        this.events.AbortCheck += (out int abort) => abort = 1;
        // The new sink answers 1, and the component asks every AbortCheck before raising any
        // PercentDone, so CrawlNext returns 0 and percents stays unchanged.
        Assert.Equal(0, this.spider.CrawlNext());
        Assert.Equal(new[] { 50 }, this.percents);
    }

    [Fact]
    public void HandlerAddedTwiceNeedsTwoRemovalsAndTheLastReleasesTheConnectionPoint()
    {
        this.AddUrls(4);
        // Reads the provider's private connection point to see when it is held and when it is
        // released.
        FieldInfo connectionPointField = this.events.GetType().GetField("m_ConnectionPoint", BindingFlags.NonPublic | BindingFlags.Instance);
        this.events.PercentDone += this.OnPercentDone;
        this.events.PercentDone += this.OnPercentDone;
        Assert.True(Marshal.IsComObject(connectionPointField.GetValue(this.events)));
        this.spider.CrawlNext();
        // Each subscription has its own sink, so one crawl calls the handler twice.
        Assert.Equal(2, this.percents.Count);

        this.events.PercentDone -= this.OnPercentDone;
        this.spider.CrawlNext();
        Assert.Equal(3, this.percents.Count);

        this.events.PercentDone -= this.OnPercentDone;
        // The second removal empties the sink list, which releases and nulls the connection point.
        Assert.Null(connectionPointField.GetValue(this.events));
        this.spider.CrawlNext();
        Assert.Equal(3, this.percents.Count);

        // Adding again runs Init, which finds a connection point and starts a new sink list.
        this.events.PercentDone += this.OnPercentDone;
        this.spider.CrawlNext();
        Assert.Equal(4, this.percents.Count);
    }

    [Fact]
    public void DisposeUnadvisesEverySinkStillListed()
    {
        this.AddUrls(2);
        bool asked = false;
        this.events.PercentDone += this.OnPercentDone;
        this.events.AbortCheck += (out int abort) => { asked = true; abort = 0; };

        ((IDisposable)this.events).Dispose();

        // Dispose ran Finalize, which unadvised both sinks, so the crawl succeeds and no handler
        // is called.
        Assert.Equal(1, this.spider.CrawlNext());
        Assert.Empty(this.percents);
        Assert.False(asked);
    }
}
