// Stands in for ArcMap, the host program that loads the add-in: the entry point.
using System;
using System.Windows.Forms;

namespace ArcMap
{
    static class Program
    {
        [STAThread]
        static void Main(string[] args)
        {
            Application.EnableVisualStyles();
            Application.Run(new MainForm(args));
        }
    }
}
