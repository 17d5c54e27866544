using System;
using System.Globalization;
using MOVIEPLAYERLib;

/// <summary>
/// A caller's part: plays a 60 second movie in the control, seeks to each position on the command
/// line (in seconds), and prints what the control answers and the events that arrive.
/// </summary>
static class Program {
    static void Main(string[] args) {
        var control = new MoviePlayerStandIn.MoviePlayer(60);
        _DMoviePlayer player = control.Control;
        var sink = new Sink();
        sink.ClickEvent += () => Console.WriteLine("Click");
        sink.DblClickEvent += () => Console.WriteLine("DblClick");
        control.Advise(sink);

        player.Play();
        foreach (var arg in args) {
            player.SetPos(double.Parse(arg, CultureInfo.InvariantCulture));
            Console.WriteLine($"GetPos: {player.GetPos()} s, GetPosByMilliSec: {player.GetPosByMilliSec()} ms");
        }
        control.Click();
        control.DblClick();
        player.Stop();
        Console.WriteLine($"Stopped at {player.GetPos()} s");
    }
}

/// <summary>The event sink; Click and DblClick go to handlers of the interop's delegate types.</summary>
class Sink : _DMoviePlayerEvents {
    public event _DMoviePlayerEvents_ClickEventHandler ClickEvent;
    public event _DMoviePlayerEvents_DblClickEventHandler DblClickEvent;

    public void Click() => ClickEvent?.Invoke();
    public void DblClick() => DblClickEvent?.Invoke();
    public void OnPlaying(double iCurrent, string strTime) => Console.WriteLine($"OnPlaying: {iCurrent} s ({strTime})");
    public void OnCompleted() => Console.WriteLine("OnCompleted");
    public void MouseMove(short Button, short Shift, int x, int y) { }
    public void MouseDown(short Button, short Shift, int x, int y) { }
    public void MouseUp(short Button, short Shift, int x, int y) { }
    public void MouseEnter() { }
    public void MouseLeave() { }
    public void OnStreamingBuffered(double iDownloadPercent) { }
    public void OnStreamingErrorMsg(string strMessage) { }
    public void OnStreamingStatus(double iDownloadRate, double iAvailableData) { }
    public void FullScreenKeyUp(short iChar, short iFlags) { }
    public void FullScreenKeyDown(short iChar, short iFlags) { }
}
