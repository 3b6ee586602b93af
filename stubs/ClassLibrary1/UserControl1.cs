// Stand-in for ClassLibrary1 (an in-house converter of harvester files whose formats the code does not
// show): both converters report that they converted nothing (False) and write no file. Written from the
// callers in NORMENIA.
namespace ClassLibrary1
{
    public class UserControl1
    {
        /// <summary>Would convert a rear file into outputFile; returns False: nothing converted.</summary>
        public static bool LmRear(string inputFile, string outputFile) => false;

        /// <summary>Would convert a "Germ" file into outputFile; returns False: nothing converted.</summary>
        public static bool ReadGerm(string inputFile, string outputFile) => false;
    }
}
