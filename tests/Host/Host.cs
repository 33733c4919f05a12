using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using System.Reflection;
using System.Runtime.ExceptionServices;
using System.Windows.Forms;

/// <summary>Runs forms in their message loop for the tests, under Mono's Windows Forms.</summary>
public static class Host
{
    /// <summary>
    /// Calls start, which runs a message loop as a program's Main does. Each message box that opens
    /// is closed and its text noted. Once the main form is up, steps runs on it; then every open
    /// form is closed. Returns the message boxes' texts.
    /// </summary>
    public static List<string> Run(Action start, Action<Form> steps)
    {
        var messages = new List<string>();
        Exception failure = null;
        var clock = Stopwatch.StartNew();
        var closer = new Timer { Interval = 50 };
        var stepper = new Timer { Interval = 100 };
        closer.Tick += delegate
        {
            foreach (Form open in Application.OpenForms.Cast<Form>().ToArray())
            {
                // Mono's message box keeps its text here.
                FieldInfo text = open.GetType().GetField("msgbox_text", BindingFlags.NonPublic | BindingFlags.Instance);
                if (text != null)
                {
                    messages.Add((string)text.GetValue(open));
                    open.Close();
                }
                else if (clock.Elapsed > TimeSpan.FromSeconds(60))
                {
                    failure = failure ?? new TimeoutException("The forms did not close.");
                    open.Close();
                }
            }
        };
        stepper.Tick += delegate
        {
            if (Application.OpenForms.Count != 1 || !Application.OpenForms[0].Visible)
                return;
            stepper.Stop();
            try
            {
                steps(Application.OpenForms[0]);
            }
            catch (Exception e)
            {
                failure = e;
            }
            foreach (Form open in Application.OpenForms.Cast<Form>().Reverse().ToArray())
                open.Close();
        };
        closer.Start();
        stepper.Start();
        try
        {
            start();
        }
        finally
        {
            closer.Dispose();
            stepper.Dispose();
        }
        if (failure != null)
            ExceptionDispatchInfo.Capture(failure).Throw();
        return messages;
    }

    /// <summary>Runs the steps on a form that holds the control, filling it.</summary>
    public static List<string> Show(Control control, Action<Form> steps)
    {
        var form = new Form { ClientSize = new System.Drawing.Size(400, 300) };
        control.Dock = DockStyle.Fill;
        form.Controls.Add(control);
        return Run(() => Application.Run(form), steps);
    }

    /// <summary>Closes the menu each time it shows, once its loop runs.</summary>
    public static void CloseWhenShown(ContextMenu menu)
    {
        menu.Popup += delegate
        {
            var timer = new Timer { Interval = 50 };
            timer.Tick += delegate
            {
                timer.Dispose();
                // Mono's ContextMenu.Hide ends the menu's loop.
                typeof(ContextMenu).GetMethod("Hide", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(menu, null);
            };
            timer.Start();
        };
    }

    /// <summary>The first control of type T inside the parent, at any depth.</summary>
    public static T Find<T>(Control parent) where T : Control =>
        parent.Controls.Cast<Control>().Select(child => child as T ?? Find<T>(child)).FirstOrDefault(found => found != null);
}
