// Stand-in for AForge.NET (AForge.Video, AForge.Video.DirectShow, AForge.Controls): webcam capture
// through DirectShow, which is not here. One plain camera is listed; while it runs, each frame is
// a blank image of its frame size (no real capture); VideoSourcePlayer is a plain Control that
// draws nothing. Written from the callers in NORMENIA.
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

    /// <summary>The capture devices of the machine: one plain camera for the video input category.</summary>
    public class FilterInfoCollection : ReadOnlyCollectionBase
    {
        public FilterInfoCollection(Guid category)
        {
            if (category == FilterCategory.VideoInputDevice) InnerList.Add(new FilterInfo("Camera"));
        }

        public FilterInfo this[int index] => (FilterInfo)InnerList[index];
    }

    /// <summary>A capture device whose frames are blank images of 640 x 480 (no DirectShow here).</summary>
    public class VideoCaptureDevice : AForge.Video.IVideoSource
    {
        public VideoCaptureDevice(string deviceMoniker)
        {
            Source = deviceMoniker;
        }

        public string Source { get; }
        public bool IsRunning { get; private set; }
        public void Start() => IsRunning = true;
        public void SignalToStop() => IsRunning = false;
        public void WaitForStop() => IsRunning = false;

        /// <summary>The current frame while running: a blank image.</summary>
        internal Bitmap GetFrame() => IsRunning ? new Bitmap(640, 480) : null;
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

        /// <summary>A copy of the source's current frame; null when none is running.</summary>
        public Bitmap GetCurrentVideoFrame() => (VideoSource as AForge.Video.DirectShow.VideoCaptureDevice)?.GetFrame();
    }
}
