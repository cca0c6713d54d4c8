// Stand-in for the ExamView engine COM library (EVENGINE2Lib.DataAccessClass), which converts ExamView
// test and bank files to its XML format. The binary formats cannot be read here: LoadFile reads the
// file as it is and SaveFile writes it back unchanged, so a file already in ExamView XML passes
// through to the product's own parser. Only the members the product calls.
using System.IO;

namespace EVENGINE2Lib
{
    public enum FileFormat { ev16XML = 16 }

    public class DataAccessClass
    {
        private byte[] content;

        public void LoadFile(string fileName) { content = File.ReadAllBytes(fileName); }

        public void SaveFile(string fileName, FileFormat format)
        {
            if (content == null) throw new IOException("No file loaded");
            File.WriteAllBytes(fileName, content);
        }
    }
}
