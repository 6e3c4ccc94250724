// The start of AudioTest2, as Visual Basic's application framework starts a program:
// My.MyProject.Application runs Form1 as its main form, and Form1 reads its Info.Version and
// calls its DoEvents.
using System;
using Microsoft.VisualBasic.ApplicationServices;

namespace Audio_Test2.My;

internal class MyApplication : WindowsFormsApplicationBase
{
    protected override void OnCreateMainForm() => MainForm = new Form1();
}

internal static class MyProject
{
    public static MyApplication Application { get; } = new MyApplication();

    [STAThread]
    private static void Main(string[] args) => Application.Run(args);
}
