using System.CodeDom;
using System.CodeDom.Compiler;
using System.Collections.Generic;
using Microsoft.CSharp;
using RazorEngine;
using RazorEngine.Compilation;
using RazorEngine.Compilation.CSharp;

namespace Melroro.Tools.Email.RazorEngine
{
    /// <summary>
    /// RazorEngine's C# compiler service, with the compiler told not to warn CS1685. RazorEngine references
    /// every assembly the process has loaded and fails on any compiler message, warnings too; on Mono, once
    /// System.Memory is loaded, mcs warns that System.Span is defined there and in mscorlib.
    /// </summary>
    public class TemplateCompilerServiceFactory : ICompilerServiceFactory
    {
        public ICompilerService CreateCompilerService(Language language)
        {
            return new CompilerService();
        }

        private class CompilerService : DirectCompilerServiceBase
        {
            public CompilerService() : base(new CSharpRazorCodeLanguage(true), new Provider(), null)
            {
            }

            // As RazorEngine's CSharpDirectCompilerService: the binder of dynamic models.
            public override IEnumerable<string> IncludeAssemblies()
            {
                return new[] { typeof(Microsoft.CSharp.RuntimeBinder.Binder).Assembly.Location };
            }
        }

        private class Provider : CSharpCodeProvider
        {
            public override CompilerResults CompileAssemblyFromDom(CompilerParameters options, params CodeCompileUnit[] compilationUnits)
            {
                options.CompilerOptions += " /nowarn:1685";
                return base.CompileAssemblyFromDom(options, compilationUnits);
            }
        }
    }
}
