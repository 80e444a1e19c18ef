using System;
using System.Linq;
using System.Windows.Forms;

// Shared by the C# tests.
public static class OpenWindows
{
    // Runs the action, closing each window with that title that it opens (a message box, say);
    // gives the number closed.
    public static int Closing(string title, Action action)
    {
        int closed = 0;
        Timer timer = new Timer { Interval = 100 };
        timer.Tick += delegate
        {
            foreach (Form f in Application.OpenForms.Cast<Form>().Where(f => f.Text == title).ToList()) { f.Close(); closed++; }
        };
        timer.Start();
        try { action(); }
        finally { timer.Stop(); timer.Dispose(); }
        return closed;
    }
}
