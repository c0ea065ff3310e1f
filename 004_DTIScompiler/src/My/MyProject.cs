namespace DTIScompiler.My {
    // Gives the program's code its My.MyProject.Computer, as Visual Basic's My namespace does.
    internal static class MyProject {
        private static readonly MyComputer computer = new MyComputer();

        internal static MyComputer Computer {
            get {
                return computer;
            }
        }
    }
}
