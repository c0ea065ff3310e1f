using System;
using System.Collections;
using System.Collections.ObjectModel;
using System.Drawing;
using System.Linq;
using DTISlib;
using Microsoft.VisualBasic.CompilerServices;

namespace DTIScompiler
{
    // This module is responsible for the instantiation
    // and entry point of the applicaiton.
    internal static class Module1
    {
        [STAThread]
        public static void Main()
        {
            bool bFinished = false;

            // The whole prompt sequence restarts from the welcome message after any exception, so
            // a bad path, unreadable image or non-numeric entry means entering everything again.
            while (bFinished == false)
            {
                try
                {
                    // set title and begin program.
                    Console.Title = "DTIS Image Sequence Complier";
                    Console.WriteLine("Welcome to the DTIS compiler. Press 'Enter' to begin.");
                    Console.ReadLine();

                    // read in output file name
                    Console.WriteLine("Please enter the filename and path of the new DTIS archive you would like to" +
                                      "    create (example: [C:\\img.dtis])");
                    string sOutput = Console.ReadLine();

                    // read in directory
                    Console.WriteLine("Please enter the directory containing the png images you would like to " +
                                      "compress into a sequence.");
                    string sDirectory = Console.ReadLine();
                    ReadOnlyCollection<string> sfiles =
                        My.MyProject.Computer.FileSystem.GetFiles(sDirectory,
                            Microsoft.VisualBasic.FileIO.SearchOption.SearchTopLevelOnly, "*.png");

                    // load images in
                    Console.WriteLine();
                    Console.WriteLine("Loading images into memory...");
                    Console.WriteLine();

                    ArrayList bmps = new ArrayList();

                    // Frames are packed in file-name order, whatever order the folder lists them in.
                    foreach (string sFile in sfiles.OrderBy(f => f, StringComparer.OrdinalIgnoreCase))
                    {
                        // Echoes only the file name, however the directory was typed.
                        Console.WriteLine(System.IO.Path.GetFileName(sFile));
                        // Copies each loaded image into a new Bitmap, then releases the loaded
                        // image and its file.
                        using (Image loaded = Image.FromFile(sFile))
                            bmps.Add(new Bitmap(loaded));
                    }

                    // create the sequence
                    Console.WriteLine();
                    Console.WriteLine("Building sequence...");

                    Sequence oSeq = new Sequence(bmps);
                    Console.WriteLine("Sequence creation sucessful.");

                    // set loop direction
                    Console.WriteLine("Please specify the loopdirection for the sequence.");
                    Console.WriteLine();
                    Console.WriteLine("0 = Fowards");
                    Console.WriteLine("1 = Backwards");
                    Console.WriteLine("2 = FowardsBackwards");
                    Console.WriteLine("3 = BackwardsFowards");
                    // A number outside the list is refused, which starts the prompts again.
                    oSeq.LoopDirection = (Sequence.ilooptype)Conversions.ToInteger(Console.ReadLine());
                    if (!Enum.IsDefined(typeof(Sequence.ilooptype), oSeq.LoopDirection))
                        throw new ArgumentException("The loop direction must be 0, 1, 2 or 3.");

                    // set loop frequency
                    Console.WriteLine("Please specify the loopfrequency for this sequence.");
                    Console.WriteLine();
                    Console.WriteLine("0 = Play Once");
                    Console.WriteLine("1 = Play Forever");

                    oSeq.LoopFrequency = (Sequence.ilooptype2)Conversions.ToInteger(Console.ReadLine());
                    if (!Enum.IsDefined(typeof(Sequence.ilooptype2), oSeq.LoopFrequency))
                        throw new ArgumentException("The loop frequency must be 0 or 1.");

                    // set fps
                    Console.WriteLine("Please enter the Frames Per Second for this sequence.");
                    oSeq.FramesPerSecond = Conversions.ToLong(Console.ReadLine());

                    // save the sequence
                    Console.WriteLine("Press 'Enter' to save the sequence, press 'c' to cancel");
                    string response = Console.ReadLine();
                    // Only a lowercase "c" cancels; any other input, including an empty line,
                    // saves.
                    if (response != "c")
                    {
                        // CreateNew throws if the output file already exists, which sends the user
                        // back to the start of the prompts.
                        oSeq.SaveToFile(sOutput, System.IO.FileMode.CreateNew);

                        Console.WriteLine("DTIS image sequence created sucessfully.");
                        Console.WriteLine("Press 'Enter' to close");
                        Console.ReadLine();
                    }

                    // Set after either saving or cancelling, so cancelling also ends the program.
                    bFinished = true;
                }
                catch (Exception ex)
                {
                    Console.WriteLine(ex.Message);
                }
            }
        }
    }
}
