/*
 * Compiles a C# source string into a library assembly named by the given filename and returns its
 * full assembly name. Null or empty source yields an empty string, and any compiler error surfaces
 * as an exception.
 */
using System;
using System.CodeDom.Compiler;
using System.Linq;

namespace ValraRo
{
    static class CSharpCompiler
    {
        internal static string Compile(string value, string filename)
        {
            try
            {
                if (!string.IsNullOrEmpty(value))
                {
                    var csc = new Microsoft.CSharp.CSharpCodeProvider();
                    var cp = new CompilerParameters();
                    cp.GenerateInMemory = true;
                    cp.GenerateExecutable = false;
                    cp.TreatWarningsAsErrors = true;
                    // With warning level 4 and warnings treated as errors, even minor warnings
                    // fail the build.
                    cp.WarningLevel = 4;
                    cp.ReferencedAssemblies.Add("System.dll");
                    cp.ReferencedAssemblies.Add("System.Windows.Forms.dll");
                    cp.ReferencedAssemblies.Add("System.Drawing.dll");
                    // Referencing the assembly that holds PeldeNo.MyForm lets the compiled source
                    // use that assembly's types.
                    cp.ReferencedAssemblies.Add(typeof(PeldeNo.MyForm).Assembly.Location);
                    cp.OutputAssembly = filename;
                    var results = csc.CompileAssemblyFromSource(cp, value);
                    // Any error, including a warning promoted by TreatWarningsAsErrors, aborts
                    // here; the thrown exception carries the compiler messages.
                    if (results.Errors.HasErrors)
                        throw new Exception(string.Join(Environment.NewLine, results.Errors.Cast<CompilerError>()));
                    return results.CompiledAssembly.FullName;
                }
                else
                    return string.Empty; 
            }
            catch
            {
                // A bare throw rethrows without resetting the stack trace.
                throw;
            }
        }
        /// <summary>
        /// The library file extension, which matches GenerateExecutable being false.
        /// </summary>
        internal static string ext = ".dll";
    }
}
