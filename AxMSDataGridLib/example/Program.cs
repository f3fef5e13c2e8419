// Example for AxMSDataGridLib: a handler vetoes a delete, and the multicaster hands its cancel back to the control's call.
using System;
using AxMSDataGridLib;

static class Program
{
    static void Main()
    {
        var grid = new AxDataGrid();
        grid.BeforeDelete += (sender, e) => { Console.WriteLine("handler: BeforeDelete, setting cancel"); e.cancel = -1; };
        MSDataGridLib.DDataGridEvents events = new AxDataGridEventMulticaster(grid);   // what the control calls
        short cancel = 0;
        events.BeforeDelete(ref cancel);
        Console.WriteLine("control gets cancel = " + cancel);
    }
}
