// Stand-in for the Shockwave Flash ActiveX control (AxShockwaveFlashObjects.AxShockwaveFlash).
// There is no Flash player: this plain control keeps the movie it was given and its play state,
// so the chart forms that host it open and run. Only the members the product calls.
using System.ComponentModel;
using System.Windows.Forms;

namespace AxShockwaveFlashObjects
{
    public class AxShockwaveFlash : Control, ISupportInitialize
    {
        public AxShockwaveFlash() { BackColor = System.Drawing.Color.White; }

        // The designer assigns the saved ActiveX state; nothing in it is used.
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public AxHost.State OcxState { get; set; }

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public string Movie { get; set; }

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public bool Playing { get; set; }

        public void LoadMovie(int layer, string url) { Movie = url; }
        public void Play() { Playing = true; }
        public void Stop() { Playing = false; }
        public void Rewind() { }

        public void BeginInit() { }
        public void EndInit() { }
    }
}
