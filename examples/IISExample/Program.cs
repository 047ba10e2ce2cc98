using System;
using GalvaVik.Designer;

// Creates or re-points the virtual directory named on the command line:
// IISExample.exe <physical path> <name>, in the file that IIS_APPHOST_CONFIG names.
class Program
{
    static void Main(string[] args)
    {
        IISVistaUtilities.CreateIIS7Dir(args[0], args[1]);
        Console.WriteLine("Virtual directory " + args[1] + " points at " + args[0]);
    }
}
