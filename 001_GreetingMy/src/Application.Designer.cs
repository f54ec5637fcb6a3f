namespace Greeting.My
{
    using Microsoft.VisualBasic.CompilerServices;
    using Microsoft.VisualBasic;
    using System;
    using System.Diagnostics;
    
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Never)]
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("MyTemplate", "8.0.0.0")]
        internal class MyApplication : global::Microsoft.VisualBasic.ApplicationServices.ConsoleApplicationBase
        {
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public MyApplication()
            {
            }
        }
}
namespace Greeting.My
{
    using Microsoft.VisualBasic.CompilerServices;
    using Microsoft.VisualBasic;
    using System;
    using System.Diagnostics;
    
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("MyTemplate", "8.0.0.0")]
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Never)]
        internal class MyComputer : global::Microsoft.VisualBasic.Devices.Computer
        {
            [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Never)]
            [global::System.Diagnostics.DebuggerHidden()]
            public MyComputer()
            {
            }
        }
}

namespace Greeting
{
    using System;
    
    [global::Microsoft.VisualBasic.CompilerServices.StandardModuleAttribute()]
    internal sealed class Module1
    {
        [global::System.STAThread()]
        public static void Main()
        {
            Console.WriteLine("Welcome to Visual Basic!");
            Console.Write("Please type your name: ");
            var name = Console.ReadLine();
            Console.WriteLine("Hello, {0}!", name);
            Console.WriteLine();
            Console.WriteLine("Press Enter to quit...");
            Console.ReadLine();
        }
    }
}
