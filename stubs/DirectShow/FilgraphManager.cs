// Stand-in for DirectShow's filter graph manager (QuartzTypeLib.FilgraphManager), used to play the
// countdown sound. There is no sound output here: the graph keeps the file it rendered and whether
// it is running, paused or stopped. Only the members the product calls.
using System.IO;

namespace QuartzTypeLib
{
    public class FilgraphManager
    {
        public string FileName { get; private set; }
        public string State { get; private set; } = "Stopped";

        public void RenderFile(string strFilename)
        {
            if (!File.Exists(strFilename.Replace('\\', Path.DirectorySeparatorChar)) && !File.Exists(strFilename))
                throw new FileNotFoundException("Cannot render file", strFilename);
            FileName = strFilename;
        }

        public void Run() { State = "Running"; }
        public void Pause() { State = "Paused"; }
        public void Stop() { State = "Stopped"; }
    }

    public class FilgraphManagerClass : FilgraphManager { }
}
