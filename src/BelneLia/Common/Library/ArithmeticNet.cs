using System;
using System.Text;
using System.IO;
using System.Collections.Specialized;
using System.CodeDom;
using System.CodeDom.Compiler;
using Microsoft.VisualBasic;
using Microsoft.CSharp;
using System.Reflection;
using System.Globalization;

namespace BelneLia.Common.Library
{
    public class ArithmeticNet
	{

		private string fEquation;
		private Assembly fAssembly;
        private HybridDictionary fVariables;
		private CodeLanguage fLanguage;

		#region Constructors
		public ArithmeticNet()
		{
			fVariables = new HybridDictionary();
		}
		#endregion

		#region Public methods and properties

		public CodeLanguage Language
		{
			get
			{
				return fLanguage;
			}
			set
			{
				fLanguage = value;
			}
		}

		public string Equation
		{
			get
			{
				return fEquation;
			}
			set
			{
				fEquation = value;
				// Clear Assembly.
				fAssembly = null;
			}
		}

		public object Value
		{
			get
			{
				//Variables are compiled in as constants, so compile expression and current variables to Assembly
				Compile();
				return Solve();
			}
		}

		public HybridDictionary Variables
		{
			get
			{
				return this.fVariables;
			}
		}

		#endregion

		#region Private methods
		//Compiles expression into Assembly
		private void Compile()
		{
			CodeDomProvider codeProvider;
			switch (fLanguage)
			{
				case CodeLanguage.VB:
					codeProvider = new Microsoft.VisualBasic.VBCodeProvider();
					break;
				default:
					codeProvider = new Microsoft.CSharp.CSharpCodeProvider();
					break;
			}

			StringBuilder sb = new StringBuilder();
			TextWriter tw = new StringWriter(sb, System.Globalization.CultureInfo.InvariantCulture);

			try
			{
				this.GenerateMethod(tw, fEquation, codeProvider);
			}
			finally
			{
				tw.Close();
			}

			CompilerParameters cp = new CompilerParameters();
			cp.GenerateInMemory = true;
			CompilerResults cr = codeProvider.CompileAssemblyFromSource(cp, sb.ToString());
			if (cr.Errors.HasErrors)
			{
				StringBuilder errors = new StringBuilder();
				foreach (CompilerError error in cr.Errors)
				{
					errors.AppendLine(error.ToString());
				}
				throw new InvalidOperationException(errors.ToString());
			}
			fAssembly = cr.CompiledAssembly;
		}


		// solves code and returns result
		// uses reflection to grab types
		private object Solve()
		{
			// Get the Type information for the generated class
			Type type = fAssembly.GetType("BelneLia.Common.Library.ArithmeticNet.AutoGen");

			// Get the method details for the Evaluate method.
			MethodInfo method = type.GetMethod("Evaluate");

			// Invoke a method on the object (invoking a static method here)
			return method.Invoke(null, null);

		}


		// generates the code assembly
		private void GenerateMethod(TextWriter output, string expression, CodeDomProvider codeGen)
		{
			// This object is the root object that describes our code structure
			CodeNamespace ns = new CodeNamespace("BelneLia.Common.Library.ArithmeticNet");

			// Our Namespace will import the common Systems namespace
			// so we don't have to fully qualify the object references
			ns.Imports.Add(new CodeNamespaceImport("System"));

			// Create a class nameed "AutoGen"
			CodeTypeDeclaration ct = new CodeTypeDeclaration("AutoGen");
			ct.IsClass = true;
			ct.TypeAttributes = TypeAttributes.Public;

			// Add our Class to our Namespace
			ns.Types.Add(ct);

			// Create a method named Evaluate that return an "Object" data type
			CodeMemberMethod method = new CodeMemberMethod();
			method.Name = "Evaluate";
			method.ReturnType = new CodeTypeReference("System.Object");

			// Specify the method Attributes (static, public, etc)
			method.Attributes = MemberAttributes.Public | MemberAttributes.Final | MemberAttributes.Static;

			foreach (string key in fVariables.Keys)
			{
				CodeVariableDeclarationStatement declaration = null;
				object value = fVariables[key];
				if (value is double)
				{
					declaration = new CodeVariableDeclarationStatement(typeof(double), key, new CodePrimitiveExpression((double)value));
				}
				else if (value is int)
				{
					declaration = new CodeVariableDeclarationStatement(typeof(int), key, new CodePrimitiveExpression((int)value));
				}
				else if (value is string)
				{
					declaration = new CodeVariableDeclarationStatement(typeof(string), key, new CodePrimitiveExpression((string)value));
				}
				method.Statements.Add(declaration);
			}

			method.Statements.Add(new CodeMethodReturnStatement(new CodeSnippetExpression(expression)));

			// Add the method to the class
			ct.Members.Add(method);

			// Now we write the code to the specified textstream using the provider
			codeGen.GenerateCodeFromNamespace(ns, output, null);


		}//GenerateMethod
		#endregion

		public enum CodeLanguage
		{
			CS = 0,
			VB = 1
		}
	}
}
