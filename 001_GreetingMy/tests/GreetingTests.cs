/*
 * Runs the GreetingMy program's entry point with console input and output redirected, then checks
 * that it prompts for a name and greets that name.
 */
namespace Greeting.Tests
{
    using System;
    using System.IO;
    using System.Reflection;
    using Xunit;

    public class GreetingTests
    {
        [Fact]
        public void GreetsTheNameTyped()
        {
            var output = new StringWriter();
            Console.SetIn(new StringReader("Ada\n\n"));
            Console.SetOut(output);

            // Passing null arguments requires an entry point with no parameters; a Main taking
            // string[] would make Invoke throw.
            Assembly.Load("GreetingMy").EntryPoint.Invoke(null, null);

            Assert.Contains("Please type your name: ", output.ToString());
            Assert.Contains("Hello, Ada!", output.ToString());
        }
    }
}
