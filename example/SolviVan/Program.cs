// Runs the three licence checks of Sage.Eb.SolviVan.OctaveInfo and prints what came back.
// Usage: SolviVan.exe [octaveid] [serialnumber] [facturenumber]
using System;
using Sage.Eb.SolviVan;

namespace SolviVan.Example
{
    static class Program
    {
        /// <summary>
        /// Main takes up to three positional arguments; any that are missing become the empty
        /// string, so the run still goes ahead. For example, with one argument "X", octaveid is "X"
        /// and the other two are "". Arguments past the third are ignored.
        /// </summary>
        static void Main(string[] args)
        {
            string octaveid = args.Length > 0 ? args[0] : "";
            string serialnumber = args.Length > 1 ? args[1] : "";
            string facturenumber = args.Length > 2 ? args[2] : "";
            var info = new OctaveInfo();

            // Only the first check is inside a try. An exception there is printed as its type name
            // and message, and the run goes on to the other two checks. An exception from either
            // of the later two ends the program.
            try
            {
                Console.WriteLine("ValidateOctaveInfo: " + info.ValidateOctaveInfo(octaveid, serialnumber, facturenumber));
            }
            catch (Exception ex)
            {
                Console.WriteLine("ValidateOctaveInfo: " + ex.GetType().Name + ": " + ex.Message);
            }

            // EbicsTS, Inactif and LastException are read from the same info object right after
            // each call, so each printed line shows the object as the preceding call left it.
            bool valid = info.ValidateOctaveInfo2(octaveid);
            Console.WriteLine("ValidateOctaveInfo2: " + valid + ", EbicsTS=" + info.EbicsTS + ", LastException=" + info.LastException);

            bool found = info.GetOctaveInfo(octaveid);
            Console.WriteLine("GetOctaveInfo: " + found + ", EbicsTS=" + info.EbicsTS + ", Inactif=" + info.Inactif + ", LastException=" + info.LastException);
        }
    }
}
