// Stand-in for AForge.NET (AForge.Video, AForge.Video.DirectShow, AForge.Controls): webcam capture
// through DirectShow, which is not here. No camera is listed and no frame ever arrives;
// VideoSourcePlayer is a plain Control. Written from the callers in 001_NORMENIA.
using System;
using System.Collections;
using System.Drawing;
using System.Windows.Forms;

namespace AForge.Video
{
    public interface IVideoSource
    {
        void Start();
        void SignalToStop();
        void WaitForStop();
        bool IsRunning { get; }
    }
}

namespace AForge.Video.DirectShow
{
    public class FilterInfo
    {
        public FilterInfo(string monikerString)
        {
            MonikerString = monikerString;
            Name = monikerString;
        }

        public string Name { get; }
        public string MonikerString { get; }
    }

    /// <summary>Categories of DirectShow filters.</summary>
    public static class FilterCategory
    {
        public static readonly Guid VideoInputDevice = new Guid("860BB310-5D01-11D0-BD3B-00A0C911CE86");
    }

    /// <summary>The capture devices of the machine: always empty here.</summary>
    public class FilterInfoCollection : ReadOnlyCollectionBase
    {
        public FilterInfoCollection(Guid category) { }

        public FilterInfo this[int index] => (FilterInfo)InnerList[index];
    }

    /// <summary>A capture device that never delivers a frame (no DirectShow here).</summary>
    public class VideoCaptureDevice : AForge.Video.IVideoSource
    {
        public VideoCaptureDevice(string deviceMoniker)
        {
            Source = deviceMoniker;
        }

        public string Source { get; }
        public bool IsRunning => false;
        public void Start() { }
        public void SignalToStop() { }
        public void WaitForStop() { }
    }
}

namespace AForge.Controls
{
    public class VideoSourcePlayer : Control
    {
        public AForge.Video.IVideoSource VideoSource { get; set; }

        public bool IsRunning => VideoSource != null && VideoSource.IsRunning;

        public void Start() => VideoSource?.Start();
        public void SignalToStop() => VideoSource?.SignalToStop();
        public void WaitForStop() => VideoSource?.WaitForStop();

        /// <summary>The last frame received: none, so null.</summary>
        public Bitmap GetCurrentVideoFrame() => null;
    }
}
