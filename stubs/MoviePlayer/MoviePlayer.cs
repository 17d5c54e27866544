// Stand-in for the MoviePlayer ActiveX control, a video renderer that can't run here (no COM, no
// Windows). It answers calls on _DMoviePlayer by their DispIds, as the control's IDispatch would,
// and keeps only play state and position: it shows and plays nothing. Events go to the sink that
// a caller hands it.
using System;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Runtime.Remoting.Messaging;
using System.Runtime.Remoting.Proxies;
using MOVIEPLAYERLib;

namespace MoviePlayerStandIn {
    public sealed class MoviePlayer : RealProxy {
        private readonly double length;
        private double position;
        private bool playing;
        private _DMoviePlayerEvents sink;

        /// <param name="length">The length of the movie it stands in for, in seconds.</param>
        public MoviePlayer(double length) : base(typeof(_DMoviePlayer)) {
            this.length = length;
        }

        public _DMoviePlayer Control => (_DMoviePlayer)GetTransparentProxy();

        /// <summary>Plays the connection point's part: events from now on go to this sink.</summary>
        public void Advise(_DMoviePlayerEvents sink) => this.sink = sink;

        /// <summary>A click and a double click on the control's window.</summary>
        public void Click() => sink?.Click();
        public void DblClick() => sink?.DblClick();

        public override IMessage Invoke(IMessage msg) {
            var call = (IMethodCallMessage)msg;
            object result = null;
            switch (call.MethodBase.GetCustomAttribute<DispIdAttribute>().Value) {
                case 47: playing = true; Seek(position); break; // Play
                case 48: playing = false; position = 0; break; // Stop
                case 49: playing = false; break; // Pause
                case 50: Seek((double)call.Args[0]); break; // SetPos
                case 52: result = position; break; // GetPos
                case 53: Seek((double)call.Args[0] / 1000); break; // SetPosByMilliSec
                case 54: result = position * 1000; break; // GetPosByMilliSec
                default: return new ReturnMessage(new NotSupportedException(call.MethodName + " is not in this stand-in"), call);
            }
            return new ReturnMessage(result, null, 0, call.LogicalCallContext, call);
        }

        private void Seek(double seconds) {
            position = Math.Max(0, Math.Min(seconds, length));
            if (!playing) return;
            sink?.OnPlaying(position, TimeSpan.FromSeconds(position).ToString(@"hh\:mm\:ss"));
            if (position < length) return;
            playing = false;
            sink?.OnCompleted();
        }
    }
}
