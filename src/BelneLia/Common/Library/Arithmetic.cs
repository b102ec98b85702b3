using System;
using System.Text;
using System.Collections;

#pragma warning disable 1591 // avoid missing xml comments warnings

namespace BelneLia.Common.Library {

	/// <summary>
	/// Arithmetic calculator for algebraic expressions.  Includes a number of mathematical
	/// functions.  Call either <see cref="Evaluate(string)"/> to perform a simple one-time calculation,
	/// or attach a <see cref="ArithmeticCheckDelegate"/> to <see cref="OnCheck"/> and a
	/// <see cref="ArithmeticValueDelegate"/> to <see cref="OnValue"/>, then call repeatedly
	/// to evaluate the expression with different values.
	/// </summary>
	public class Arithmetic {
		#region Public types
		/// <summary>
		/// Arithmetic delegate for user functions and variables.
		/// </summary>
		/// <param name="callbackData">Additional data for error messages.</param>
		/// <param name="name">The name of the function or variable.</param>
		/// <param name="noParam">The number of parameters for a function.</param>
		/// <param name="checkData">Data that will be fed to <see cref="ArithmeticValueDelegate"/>
		/// to return the value of the function or variable.</param>
		/// <returns>True if the function or variable is available (and <paramref name="checkData"/>
		/// has been set), false otherwise.</returns>
		public delegate bool ArithmeticCheckDelegate(object callbackData, string name, int noParam, out object checkData);

		/// <summary>
		/// Arithmetic delegate for values of user functions and variables.
		/// </summary>
		/// <param name="callbackData">Additional data for error messages.</param>
		/// <param name="checkData">The data used to identify the function and its parameters,
		/// which have to be calculated.</param>
		/// <param name="parameters">An array with the values of the parameters, or <see langword="null"/>
		/// if the user function or variable has no parameters.</param>
		/// <param name="result">The result of the user function or variable calculation.</param>
		/// <returns>True if the function or variable is available (and <paramref name="result"/>
		/// has been set), false otherwise.</returns>
		public delegate bool ArithmeticValueDelegate(object callbackData, object checkData, object[] parameters, out object result);
		#endregion
		#region Private static constants
		private const string ERR_DIV0 = "[AR100] Divide by zero.";
		private const string ERR_MOD0 = "[AR101] Modulus to base zero.";
		private const string ERR_MISB = "[AR102] Mismatched brackets.";
		private const string ERR_NOQU = "[AR103] Closing character quote not found.";
		private const string ERR_UNREC = "[AR104] Unrecognised expression/term.";
		private const string ERR_HEX = "[AR105] Could not decode hexadecimal number.";
		private const string ERR_NUMB = "[AR106] Could not decode number.";
		private const string ERR_NODO = "[AR107] Nothing to do.";
		private const string ERR_PARAMLIMIT = "[AR108] Too many parameters to user function.";
		private const string ERR_NOBRACKET = "[AR109] Expected an opening bracket.";
		private const string ERR_NOCOMMA = "[AR110] Expected a comma.";
		private const string ERR_STKEMPTY = "[AR120] Stack is empty.";
		private const string ERR_STACK = "[AR121] Stack is not empty.";
		private const string ERR_STKOF = "[AR122] Stack overflow.";
		private const string ERR_COMPEXPR = "[AR123] Error compiling expression.";
		private const string ERR_NOCALLBACK = "[AR124] No user functions available.";
		private const string ERR_EVALEXPR = "[AR125] Invalid compiled expression code.";
		private const string ERR_WhereFalse = "[AR126] Where(...) clause is not true.";
		private const string ERR_Format = "[AR127] Invalid value type for format.";
		private const string ERR_Unused = "[AR130] Unparsed expression \"{0}\".";
		private const string MSG_LOC = "\rAt or before »« in {0}»{1}«{2}";
		private const string MSG_STACK = "\rStack: {0}";
		#endregion
		#region Private types
		/// <summary>
		/// Opcodes in fOutput. CVALUE is followed by one operand entry and CUSER by two (count and
		/// check data). Every other opcode stands alone. CEND always ends the list.
		/// </summary>
		private enum EOpCode	{ CEND=0, CVALUE, CPI, CE, CNEG, CABS, CSIN, CCOS, CTAN, CLN, CSQRT, CLOG, CSINH,
			CCOSH, CTANH, CASIN, CACOS, CATAN, CEXP, CRND, CACOSH, CASINH, CATANH, CATAN2,
			CMAX, CMIN, CLEFT, CRIGHT, CMID, CTRIM, CDATE, CFORMAT, CPOW, CRND2, CTIMES, CDIV, CREM, 
			CADD, CSUB, CLT, CGT, CLE, CGE, CEQ, CNE, CAND, COR, CDERIV, CINTO, CINTC, CWHERE,
			CIF, CUSER
		};
		#endregion
		#region Private fields
		/// <summary>
		/// Postfix program: opcodes mixed with their inline operands. It is rebuilt only by
		/// Compile.
		/// </summary>
		private ArrayList	fOutput;	// Output queue of compiled functions/parameters/etc
		/// <summary>
		/// Always ends with an extra '\0', so reading one character past the formula returns the
		/// terminator instead of throwing.
		/// </summary>
		private string		fInput;		// Input expression (to format)
		private string		fUnused;	// unused characters, may be used as something else
		private object		fCallbackData;
		private bool		fIsCompiled;// True when fInput has been compiled to fOutput
		private bool		fIsOK;		// True when the result is OK, false if there is a compile-time error
		/// <summary>
		/// Set to -1 outside Compile. During parsing it stays between 0 and fInputLength.
		/// </summary>
		private int			fParsePoint; // Parsing point (to parse fInput, index)
		/// <summary>
		/// Length of the formula without the '\0' terminator. All "more input" tests compare
		/// against this, not fInput.Length.
		/// </summary>
		private int			fInputLength; // duh...
		/// <summary>
		/// Created on first use by the dice opcodes and then kept, so repeated evaluations continue
		/// one random sequence.
		/// </summary>
		private Random		fRandom;	// User by RND()
		private ArithmeticCheckDelegate fCheck;
		private ArithmeticValueDelegate fValue;
        #endregion
		#region Private methods
		private void Initialise() {
			fInput = "";
			fUnused = "";
			fIsCompiled = false;
			fIsOK = false;
			fCallbackData = null;
			fParsePoint = -1;
			fOutput = new ArrayList();
		}
		/// <summary>
		/// Constructs an arithmetic evaluator that returns the value of an expression.
		/// </summary>
		public Arithmetic() {
			this.Initialise();
		}
		/// <summary>
		/// Gets or sets the equation to be evaluated.
		/// </summary>
		public string Equation {
			get {
				// gets rid of null char at end
				return this.fInput.Substring(0, this.fInputLength);
			}
			set {
				if (string.IsNullOrEmpty(value)) {
					this.fInputLength = 0;
					// A lone terminator with length 0 makes Compile report "Nothing to do" instead
					// of failing on an index.
					this.fInput = "\0"; // avoid errors during indexing
				}
				else {
					this.fInputLength = value.Length;
					this.fInput = value + '\0'; // fInput.Length will be one longer than returned Equation
				}
				// Setting the formula forces the next Compile to parse again. OnCheck and
				// CallbackData are used only while compiling.
				this.fIsCompiled = false;
			}
		}
		/// <summary>
		/// One-time calculation of a formula. This is slower than using <see cref="Arithmetic"/> and then
		/// <see cref="Arithmetic.Value"/> on the returned <see cref="Arithmetic"/> instance.
		/// </summary>
		/// <param name="equation">The formula to be calculated.</param>
		/// <returns>Returns the result of the calculation.</returns>
		/// <exception cref="ArithmeticException"> - <paramref name="equation"/> has unused characters.</exception>
		public static double Evaluate(string equation) {
			Arithmetic eval = new Arithmetic();
			eval.Equation = equation;
			// Leftover text counts as an error here, so "1+2 abc" is rejected instead of returning
			// 3.
			if (eval.Unused.Length > 0)
				throw new ArithmeticException(string.Format(System.Globalization.CultureInfo.CurrentCulture, ERR_Unused, eval.Unused));
			return eval.Value;
		}
		/// <summary>
		/// Returns true if there is no compile-time error.
		/// </summary>
		/// <remarks>
		/// <para>Use this to detect errors in an expression.  Call <see cref="Compile()"/> to display an
		/// informative error message.</para>
		/// </remarks>
		public bool IsOK {
			get { 
				// Compiling can throw on a syntax error. In that case this property throws and
				// never returns false.
				Compile();
				return this.fIsOK;
			}
		}
		/// <summary>
		/// Attach a function to check the validity of user functions and variables.
		/// </summary>
		public ArithmeticCheckDelegate OnCheck {
			get { return this.fCheck; }
			set {this.fCheck = value; }
		}
		/// <summary>
		/// Attach a function to calculate the value of user functions and variables.
		/// </summary>
		public ArithmeticValueDelegate OnValue {
			get { return this.fValue; }
			set {this.fValue = value; }
		}
		/// <summary>
		/// Gets the string at the end of a compiled equation that was not part of the equation.
		/// Can be used by calling <see cref="Compile"/> to detect mismatched brackets in
		/// expressions.
		/// </summary>
		public string Unused {
			get {
				Compile();
				return this.fUnused;
			}
		}
		/// <summary>
		/// Additional data for exception messages.
		/// </summary>
		public object CallbackData {
			get { return this.fCallbackData;}
			set { this.fCallbackData = value; }
		}
		/// <summary>
		/// Evaluates the formula as a double-precision floating number. This will return 1 or 
		/// 0 for boolean operations.
		/// </summary>
		public double Value {
			get {
				Compile();
				return Convert.ToDouble(Evaluate(), System.Globalization.CultureInfo.InvariantCulture);
			}
		}
		/// <summary>
		/// Evaluates the formula as a string.
		/// </summary>
		public string Text {
			get {
				Compile();
				return Evaluate().ToString();
			}
		}
		/// <summary>
		/// Always throws. The return type only lets callers write it as an expression. The message
		/// shows up to 20 characters on each side of the parse point, and the character at the
		/// point itself sits between the » « marks.
		/// </summary>
		private string ParseError(string errMessage) {
			int a = this.fParsePoint-20;
			if (a < 0)
				a = 0;
			int b = this.fParsePoint+20;
			if (b >= this.fInputLength)
				b = fInputLength-1;
			throw new ArithmeticException(errMessage + 
				string.Format(System.Globalization.CultureInfo.CurrentCulture, MSG_LOC, 
				this.fInput.Substring(a, this.fParsePoint-a), this.fInput[this.fParsePoint], this.fInput.Substring(this.fParsePoint+1, Math.Max(0, b-this.fParsePoint))));
		}
		/// <summary>
		/// Always throws. The message lists the remaining stack contents, top first, separated by
		/// ", ".
		/// </summary>
		private static string EvalError(Stack stack, string errMessage) {
			StringBuilder sb = new StringBuilder();
			if (stack == null || stack.Count == 0)
				sb.Append("empty");
			else {
				foreach (object o in stack) {
					sb.Append(", ");
					sb.Append( o.ToString() );
				}
				// Strips the leading ", " added before the first item.
				if (sb.Length > 2)
					sb.Remove(0, 2);
			}
			throw new ArithmeticException(errMessage + 
				string.Format(System.Globalization.CultureInfo.CurrentCulture, MSG_STACK, sb) );
		}
		/// <summary>
		/// Hands unknown names to OnCheck. The returned check data is stored in the compiled code
		/// and given back to OnValue at evaluation time. Without OnCheck, or if it refuses the
		/// name, this is a parse error.
		/// </summary>
		private void FindPar(string name, int noParam) {
			object result = null;
			if (fCheck != null && fCheck( fCallbackData, name, noParam, out result)) {
				// Layout is CUSER, parameter count, check data. Evaluate reads exactly these three
				// entries.
				this.fOutput.Add( EOpCode.CUSER );
				this.fOutput.Add( noParam );
				this.fOutput.Add( result );
				return;
			}
			this.ParseError(ERR_UNREC);
		}
		/// <summary>
		/// Skips whitespace, retruns true if there is more input
		/// </summary>
		private bool Skip() {
			// Braces hold comments and are skipped like whitespace. An unclosed '{' swallows the
			// rest of the formula.
			while (this.fParsePoint < this.fInputLength) {
				char c = this.fInput[this.fParsePoint];
				if (c == ' ' || c == '\t')
					this.fParsePoint++;
				else if (c != '{')
					break;
				else {
					this.fParsePoint = this.fInput.IndexOf('}', this.fParsePoint);
					if (this.fParsePoint < 0)
						this.fParsePoint = this.fInputLength;
					else
						this.fParsePoint++;
				}
			}
			return this.fParsePoint < this.fInputLength;
		}
		/// <summary>
		/// Checks and fast-forwards if s is next
		/// </summary>
		private bool Check(char s) {
			// Case-insensitive single-character match. It consumes the character only on a match.
			if (this.fParsePoint < this.fInputLength && char.ToLowerInvariant(s) == char.ToLowerInvariant(this.fInput[this.fParsePoint])) {
				this.fParsePoint++;
				return true;
			}
			return false;
		}
		/// <summary>
		/// Checks and fast-forwards if s is next
		/// </summary>
		private bool Check(string s) {
			// Matches a whole word only. The word must not be followed by a letter or digit. So
			// "sin" does not match the start of "sinh", and the constant "e" does not match "exp"
			// or a variable "eps".
			if (this.fParsePoint + s.Length <= this.fInputLength 
				&& string.Compare(s, this.fInput.Substring(this.fParsePoint, s.Length), true, System.Globalization.CultureInfo.InvariantCulture) == 0) {
				int next = this.fParsePoint + s.Length;
				// At exactly the end there is no following character to test. fInput[next] would
				// be the terminator.
				if (next == this.fInputLength) { // next>=this.fInputLength won't work!
					this.fParsePoint = next;
					return true;
				}
				char ch = this.fInput[next];
				if (!char.IsLetterOrDigit(ch)) {
					this.fParsePoint = next;
					return true;
				}
			}
			return false;
		}
		/// <summary>
		/// Parses "(a, b, ...)" with exactly noParam comma-separated arguments, each a full
		/// expression, then emits the opcode once all arguments are on the output.
		/// </summary>
		private void DoFunction(int noParam, EOpCode code) {
			this.Skip();
			for(int i=0; i<noParam; i++) {
				if (i==0 && !this.Check('('))
					this.ParseError(ERR_NOBRACKET);
				else if (i>0 && !this.Check(','))
					this.ParseError(ERR_NOCOMMA);
				this.Level1();
				this.Skip();
			}
            if (!this.Check(')'))
				this.ParseError(ERR_MISB);
			this.fOutput.Add(code);
		}
		private bool TryFunction(string function, EOpCode code) {
			return TryFunction(function, code, 1);
		}
		/// <summary>
		/// One-argument functions take a single Level6 operand with no brackets required. So "sin
		/// 2^2" means (sin 2)^2, and "sin(x)" works only because brackets are themselves a Level6
		/// operand.
		/// </summary>
		private bool TryFunction(string function, EOpCode code, int noParams) {
			if (this.Check(function)) {
				if (noParams == 1) {
					this.Level6();
					this.fOutput.Add(code);
				}
				else
					this.DoFunction(noParams, code);
				return true;
			}
			return false;
		}
		/// <summary>
		/// Highest precedence: signs, brackets, literals, constants, built-in functions, and user
		/// names. Each case either emits code and returns, or breaks out to user-name parsing.
		/// </summary>
		private void Level6() {
			this.Skip();
			// At the end of input this reads the '\0' terminator. No case matches it, so it
			// reaches the "unrecognised" error below.
			switch(this.fInput[this.fParsePoint]) {
				case '+':
					this.fParsePoint++;
					this.Level6();
					return;
				case '-':
					this.fParsePoint++;
					this.Level6();
					this.fOutput.Add(EOpCode.CNEG);
					return;
				case '(':
					this.fParsePoint++;
					this.Level1();
					this.Skip();
					if (!this.Check(')'))
						this.ParseError(ERR_MISB);
					return;
				// Prefix '#' is a single random roll of its operand.
				case '#':
					this.fParsePoint++;
					this.Level6();
					this.fOutput.Add(EOpCode.CRND);
					return;
				case '$':
					StringBuilder expo = new StringBuilder();
					this.fParsePoint++;
					// The '\0' terminator is not a hex digit, so this loop stops at the end of the
					// formula.
					while ("0123456789ABCDEFabcdef".IndexOf(this.fInput[this.fParsePoint])>=0)
						expo.Append(this.fInput[this.fParsePoint++]);
					if (expo.Length==0)
						this.ParseError(ERR_HEX);
					this.fOutput.Add(EOpCode.CVALUE);
					// Hex literals become doubles, so they mix freely with decimal numbers.
					this.fOutput.Add((double)Convert.ToInt32(expo.ToString(), 16));
					return;
				// Quoted text becomes a string value with no escapes. The text runs to the next
				// matching quote.
				case '\'':
					this.fParsePoint++;
					if (this.fParsePoint < this.fInputLength) {
						int e1 = this.fInput.IndexOf('\'', this.fParsePoint);
						if (e1<0)
							this.ParseError(ERR_NOQU);
						this.fOutput.Add(EOpCode.CVALUE);
						this.fOutput.Add(this.fInput.Substring(this.fParsePoint, e1-this.fParsePoint));
						this.fParsePoint = e1+1;
					}
					else
						this.ParseError(ERR_NOQU);
					return;
				case '"':
					this.fParsePoint++;
					if (this.fParsePoint < this.fInputLength) {
						int e2 = this.fInput.IndexOf('"', this.fParsePoint);
						if (e2<0)
							this.ParseError(ERR_NOQU);
						this.fOutput.Add(EOpCode.CVALUE);
						this.fOutput.Add(this.fInput.Substring(this.fParsePoint, e2-this.fParsePoint));
						this.fParsePoint = e2+1;
					}
					else
						this.ParseError(ERR_NOQU);
					return;
				case 'A':
				case 'a':
					// Order matters because matching is whole-word. An unmatched word falls
					// through to a user name, so "asinh" still works even though it is listed
					// after "asin".
					if (this.TryFunction("asin", EOpCode.CASIN)) {}
					else if (this.TryFunction("acos", EOpCode.CACOS)) {}
					else if (this.TryFunction("atan", EOpCode.CATAN)) {}
					else if (this.TryFunction("asinh", EOpCode.CASINH)) {}
					else if (this.TryFunction("acosh", EOpCode.CACOSH)) {}
					else if (this.TryFunction("atanh", EOpCode.CATANH)) {}
					else if (this.TryFunction("atan2", EOpCode.CATAN2, 2)) {}
					else if (this.TryFunction("abs", EOpCode.CABS)) {}
					else break;
					return;
				case 'C':
				case 'c':
					if (this.TryFunction("cos", EOpCode.CCOS)) {}
					else if (this.TryFunction("cosh", EOpCode.CCOSH)) {}
					else break;
					return;
				case 'D':
				case 'd':
					if (this.TryFunction("date", EOpCode.CDATE)) {}
					else break;
					return;
				case 'E':
				case 'e':
					if (this.TryFunction("exp", EOpCode.CEXP)) {}
					else if (this.Check("e")) {
						this.fOutput.Add(EOpCode.CE);
						return;
					}
					else break;
					return;
				case 'F':
				case 'f':
					if (this.TryFunction("format", EOpCode.CFORMAT, 2)) {}
					else break;
					return;
				case 'I':
				case 'i':
					if (this.TryFunction("if", EOpCode.CIF, 3)) {}
					else break;
					return;
				case 'L':
				case 'l':
					if (this.TryFunction("left", EOpCode.CLEFT, 2)) {}
					else if (this.TryFunction("ln", EOpCode.CLN)) {}
					else if (this.TryFunction("log", EOpCode.CLOG)) {}
					else break;
					return;
				case 'M':
				case 'm':
					if (this.TryFunction("mid", EOpCode.CMID, 3)) {}
					else if (this.TryFunction("min", EOpCode.CMIN,2)) {}
					else if (this.TryFunction("max", EOpCode.CMAX,2)) {}
					else break;
					return;
				case 'P':
				case 'p':
					if (this.Check("pi")) {
						this.fOutput.Add(EOpCode.CPI);
						return;
					}
					else break;
				case 'R':
				case 'r':
					if (this.TryFunction("right", EOpCode.CRIGHT, 2)) {}
					else break;
					return;
				case 'S':
				case 's':
					if (this.TryFunction("sin", EOpCode.CSIN)) {}
					else if (this.TryFunction("sinh", EOpCode.CSINH)) {}
					else if (this.TryFunction("sqrt", EOpCode.CSQRT)) {}
					else break;
					return;
				case 'T':
				case 't':
					if (this.TryFunction("tan", EOpCode.CTAN)) {}
					else if (this.TryFunction("tanh", EOpCode.CTANH)) {}
					else if (this.TryFunction("time", EOpCode.CDATE)) {}
					else if (this.TryFunction("trim", EOpCode.CTRIM)) {}
					else break;
					return;
				case 'W':
				case 'w':
					if (this.TryFunction("where", EOpCode.CWHERE, 2)) {}
					else break;
					return;
				// A number may start with '.', for example ".5", and may carry an exponent such as
				// "1.5e-3".
				case '.':
				case '0':
				case '1':
				case '2':
				case '3':
				case '4':
				case '5':
				case '6':
				case '7':
				case '8':
				case '9':
					StringBuilder num = new StringBuilder();
					while (this.fParsePoint<this.fInputLength && char.IsDigit(this.fInput[this.fParsePoint]))
						num.Append(this.fInput[this.fParsePoint++]);
					if (this.fParsePoint < this.fInputLength && this.fInput[this.fParsePoint] == '.') {
						num.Append(this.fInput[this.fParsePoint++]);
						while (this.fParsePoint < this.fInputLength && char.IsDigit(this.fInput[this.fParsePoint]))
							num.Append(this.fInput[this.fParsePoint++]);
					}
					if (this.fParsePoint < this.fInputLength && (this.fInput[this.fParsePoint] == 'e' || this.fInput[this.fParsePoint] == 'E')) {
						num.Append(this.fInput[this.fParsePoint++]);
						if (this.fParsePoint < this.fInputLength && (this.fInput[this.fParsePoint] == '+' || this.fInput[this.fParsePoint] == '-'))
							num.Append(this.fInput[this.fParsePoint++]);
						while (this.fParsePoint < this.fInputLength && char.IsDigit(this.fInput[this.fParsePoint]))
							num.Append(this.fInput[this.fParsePoint++]);
					}
					this.fOutput.Add(EOpCode.CVALUE);
					// The invariant culture keeps '.' as the decimal separator whatever the
					// current locale.
					this.fOutput.Add(double.Parse(num.ToString(), System.Globalization.CultureInfo.InvariantCulture));
					return;
			}
			// Anything else is a user name. Square brackets allow names with spaces or symbols,
			// for example "[unit price]".
			StringBuilder name = new StringBuilder();
			if (this.Check('[')) {
				int end = this.fInput.IndexOf(']', this.fParsePoint);
				if (end <= 0)
					this.ParseError(ERR_MISB);
				name.Append(this.fInput.Substring(this.fParsePoint, end-this.fParsePoint));
				this.fParsePoint = end+1;
			}
			else if (this.fParsePoint < this.fInputLength && char.IsLetterOrDigit(this.fInput[this.fParsePoint])) {
				while (this.fParsePoint < this.fInputLength && char.IsLetterOrDigit(this.fInput[this.fParsePoint]))
					name.Append(this.fInput[this.fParsePoint++]);
			}
			if (name.Length > 0) {
				this.Skip();
				int noParam = 0;
				// A name with brackets is a user function. The arguments are counted here, and
				// OnCheck decides whether that count is valid.
				if (this.Check('(')) {
					do {
						noParam++;
						this.Level1();
						this.Skip();
					} while(this.Check(','));
					if (!this.Check(')'))
						this.ParseError(ERR_MISB);
				}
				this.FindPar(name.ToString(), noParam);
			}
			else
				this.ParseError(ERR_UNREC);
		}
		/// <summary>
		/// Binary '^' and '#' are left-associative: "2^3^2" is (2^3)^2 = 64. "a#b" rolls a dice
		/// with b sides and sums the results.
		/// </summary>
		private void Level5() {
			this.Level6();
			while (this.Skip()) {
				switch (this.fInput[this.fParsePoint]) {
					case '^':
						this.fParsePoint++;
						this.Level6();
						this.fOutput.Add(EOpCode.CPOW);
						break;
					case '#':
						this.fParsePoint++;
						this.Level6();
						this.fOutput.Add(EOpCode.CRND2);
						break;
					default:
						return;
				}
			}
		}
		/// <summary>
		/// Multiplicative level: '*', '/', '%' and the word "mod". A word starting with 'm' that is
		/// not "mod" ends this level.
		/// </summary>
		private void Level4() {
			this.Level5();
			while (this.Skip()) {
				switch (this.fInput[this.fParsePoint]) {
					case '*':
						this.fParsePoint++;
						this.Level5();
						this.fOutput.Add(EOpCode.CTIMES);
						break;
					case '/':
						this.fParsePoint++;
						this.Level5();
						this.fOutput.Add(EOpCode.CDIV);
						break;
					case 'M':
					case 'm':
						if (this.Check("mod")) {
							this.Level5();
							this.fOutput.Add(EOpCode.CREM);
						}
						else return;
						break;
					case '%':
						this.fParsePoint++;
						this.Level5();
						this.fOutput.Add(EOpCode.CREM);
						break;
					default:
						return;
				}
			}
		}
		/// <summary>
		/// Additive level. '+' also joins strings at evaluation time.
		/// </summary>
		private void Level3() {
			this.Level4();
			while (this.Skip()) {
				switch (this.fInput[this.fParsePoint]) {
					case '+':
						this.fParsePoint++;
						this.Level4();
						this.fOutput.Add(EOpCode.CADD);
						break;
					case '-':
						this.fParsePoint++;
						this.Level4();
						this.fOutput.Add(EOpCode.CSUB);
						break;
					default:
						return;
				}
			}
		}
		/// <summary>
		/// Comparisons. Both "&lt;=" and "=&lt;" mean less-or-equal, and "&lt;&gt;", "&gt;&lt;",
		/// "==!" and "!=" all mean not-equal. A single '=' tests equality.
		/// </summary>
		private void Level2() {
			if (this.fParsePoint >= this.fInputLength)
				this.ParseError(ERR_NODO);
			this.Level3();
			while (this.Skip()) {
				switch (this.fInput[this.fParsePoint]) {
					case '=':
						// Safe to read one character ahead. Skip returned true, so the parse point
						// is inside the formula, and the character after it is at worst the
						// terminator.
						switch (this.fInput[this.fParsePoint+1]) {
							case '<':
								this.fParsePoint+=2;
								this.Level3();
								this.fOutput.Add(EOpCode.CLE);
								break;
							case '>':
								this.fParsePoint+=2;
								this.Level3();
								this.fOutput.Add(EOpCode.CGE);
								break;
							case '=':
								this.fParsePoint+=2;
								this.Level3();
								this.fOutput.Add(EOpCode.CEQ);
								break;
							case '!':
								this.fParsePoint+=2;
								this.Level3();
								this.fOutput.Add(EOpCode.CNE);
								break;
							default:
								this.fParsePoint++;
								this.Level3();
								this.fOutput.Add(EOpCode.CEQ);
								break;
						}
						continue;
					case '<':
						switch (this.fInput[this.fParsePoint+1]) {
							case '>':
								this.fParsePoint+=2;
								this.Level3();
								this.fOutput.Add(EOpCode.CNE);
								break;
							case '=':
								this.fParsePoint+=2;
								this.Level3();
								this.fOutput.Add(EOpCode.CLE);
								break;
							default:
								this.fParsePoint++;
								this.Level3();
								this.fOutput.Add(EOpCode.CLT);
								break;
						}
						continue;
					case '>':
						switch (this.fInput[this.fParsePoint+1]) {
							case '<':
								this.fParsePoint+=2;
								this.Level3();
								this.fOutput.Add(EOpCode.CNE);
								break;
							case '=':
								this.fParsePoint+=2;
								this.Level3();
								this.fOutput.Add(EOpCode.CGE);
								break;
							default:
								this.fParsePoint++;
								this.Level3();
								this.fOutput.Add(EOpCode.CGT);
								break;
						}
						continue;
					case '!':
						switch (this.fInput[this.fParsePoint+1]) {
							case '<':
								this.fParsePoint+=2;
								this.Level3();
								this.fOutput.Add(EOpCode.CGE);
								break;
							case '>':
								this.fParsePoint+=2;
								this.Level3();
								this.fOutput.Add(EOpCode.CLE);
								break;
							case '=':
								this.fParsePoint+=2;
								this.Level3();
								this.fOutput.Add(EOpCode.CNE);
								break;
							default:
								this.fParsePoint++;
								this.Level3();
								this.fOutput.Add(EOpCode.CEQ);
								break;
						}
						continue;
					default:
						return;
				}
			}
		}
		/// <summary>
		/// Lowest precedence: '&amp;' and '|' at the same level, left to right. Also the entry
		/// point for every argument and bracketed subexpression.
		/// </summary>
		private void Level1() {
			if (this.fParsePoint >= this.fInputLength)
				this.ParseError(ERR_NODO);
			this.Level2();
			while (this.Skip()) {
				switch (this.fInput[this.fParsePoint]) {
					case '&':
						this.fParsePoint++;
						this.Level2();
						this.fOutput.Add(EOpCode.CAND);
						break;
					case '|':
						this.fParsePoint++;
						this.Level2();
						this.fOutput.Add(EOpCode.COR);
						break;
					default:
						return;
				}
			}
		}
		/// <summary>
		/// Compiles the expression (formula).  Use this to detetct syntax errors, and to check for
		/// unused characters at the end of the expression.  Does nothing when called a second time for
		/// the same expression.
		/// </summary>
		/// <remarks>
		/// <para>Whitespace in the expression is allowed as long as long as symbols are not broken up.
		/// Allowed characters are "0123456789.$[]{}+-/*%^()=<>&|#!e'".  Everything else will accumulate in 
		/// <see cref="Unused"/> after the expression. Case is not significant for symbols, but is
		/// important inside quotes.  Additional characters may accumulate in <see cref="Unused"/>
		/// if you extend this class.</para>
		/// <para>Single line comments are allowed by adding a portion enclosed in {...}.  
		/// Multiple line comments are <b>not</b> supported.</para>
		/// </remarks>
		public void Compile() {
			// Compiles only once per formula. fIsCompiled is set before parsing, so a formula that
			// failed is not parsed again until Equation is set.
			if (this.fIsCompiled)
				return;
			this.fIsCompiled = true;
			fIsOK = false;
			this.fOutput = new ArrayList();
			fUnused = "";
			if (this.fInput == null || this.fInput.Length==0)
				ParseError(ERR_NODO);
			this.fParsePoint = 0;
			try {
				this.Level1();
				fIsOK = true;
			}
			finally {
				// Runs even when parsing throws. CEND and Unused are always valid afterwards,
				// while fIsOK stays false so that Evaluate refuses to run.
				this.fOutput.Add(EOpCode.CEND);
				// Text after the last parsed symbol. This is how a stray ')' or an unknown
				// operator shows up, without an error being raised.
				this.fUnused = this.fInput.Substring(this.fParsePoint, this.fInputLength-this.fParsePoint).Trim();
				this.fParsePoint = -1;
			}
		}
		/// <summary>
		/// Evaluates the compiled expression as an object.
		/// </summary>
		public object Evaluate() {
			this.Compile();
			Stack stack = new Stack();
			int i = 0;
			EOpCode code;
			double d1, d2;
			string sb1;
			object op1, op2;
			int countParam;
			object[] parameters;
			// A formula that failed to compile is never run.
			if (!fIsOK)
				EvalError(stack, ERR_COMPEXPR);
			do {
				code = (EOpCode)this.fOutput[i++];
				switch (code) {
					case EOpCode.CEND:
						if (stack.Count == 0)
							EvalError(stack, ERR_STKEMPTY);
						else if (stack.Count > 1)
							EvalError(stack, ERR_STACK);
						// A valid program leaves exactly one value on the stack.
						return stack.Pop();
					case EOpCode.CVALUE:
						// The operand entry follows the opcode, so i skips past it.
						stack.Push(this.fOutput[i++]);
						break;
					case EOpCode.CPI:
						stack.Push(Math.PI);
						break;
					case EOpCode.CE:
						stack.Push(Math.E);
						break;
					case EOpCode.CNEG:
						stack.Push(-(double)stack.Pop());
						break;
					case EOpCode.CABS:
						stack.Push(Math.Abs((double)stack.Pop()));
						break;
					case EOpCode.CSIN:
						stack.Push(Math.Sin((double)stack.Pop()));
						break;
					case EOpCode.CCOS:
						stack.Push(Math.Cos((double)stack.Pop()));
						break;
					case EOpCode.CTAN:
						stack.Push(Math.Tan((double)stack.Pop()));
						break;
					case EOpCode.CLN:
						stack.Push(Math.Log((double)stack.Pop()));
						break;
					case EOpCode.CSQRT:
						stack.Push(Math.Sqrt((double)stack.Pop()));
						break;
					case EOpCode.CLOG:
						stack.Push(Math.Log10((double)stack.Pop()));
						break;
					case EOpCode.CSINH:
						stack.Push(Math.Sinh((double)stack.Pop()));
						break;
					case EOpCode.CCOSH:
						stack.Push(Math.Cosh((double)stack.Pop()));
						break;
					case EOpCode.CTANH:
						stack.Push(Math.Tanh((double)stack.Pop()));
						break;
					case EOpCode.CASIN:
						stack.Push(Math.Asin((double)stack.Pop()));
						break;
					case EOpCode.CACOS:
						stack.Push(Math.Acos((double)stack.Pop()));
						break;
					case EOpCode.CATAN:
						stack.Push(Math.Atan((double)stack.Pop()));
						break;
					case EOpCode.CASINH:
						stack.Push(ArcSinh((double)stack.Pop()));
						break;
					case EOpCode.CACOSH:
						stack.Push(ArcCosh((double)stack.Pop()));
						break;
					case EOpCode.CATANH:
						stack.Push(ArcTanh((double)stack.Pop()));
						break;
					case EOpCode.CEXP:
						stack.Push(Math.Exp((double)stack.Pop()));
						break;
					case EOpCode.CRND:
						d1 = (double)stack.Pop();
						if (d1 <= 0)
							stack.Push(0.0);
						else {
							if (this.fRandom == null)
								this.fRandom = new Random();
							stack.Push((double)this.fRandom.Next(1, (int)d1 + 1));
						}
						break;
					case EOpCode.CPOW:
						d1 = (double)stack.Pop();
						d2 = (double)stack.Pop();
						if (d1 == 0.0)
							stack.Push(1.0);
						else
							stack.Push(Math.Pow(d2,d1));
						break;
					case EOpCode.CATAN2:
						d1 = (double)stack.Pop();
						stack.Push(Math.Atan2((double)stack.Pop(), d1));
						break;
					case EOpCode.CLEFT:
						d1 = (double)stack.Pop();
						sb1 = stack.Pop().ToString();
						stack.Push(sb1.Substring(0, (int)d1));
						break;
					case EOpCode.CRIGHT:
						d1 = (double)stack.Pop();
						sb1 = stack.Pop().ToString();
						stack.Push(sb1.Substring(sb1.Length-(int)d1));
						break;
					case EOpCode.CMID:
						d1 = (double)stack.Pop();
						d2 = (double)stack.Pop();
						sb1 = stack.Pop().ToString();
						stack.Push(sb1.Substring((int)d2-1, (int)d1));
						break;
					case EOpCode.CTRIM:
						// Unlike the other string functions, this needs a string operand. A number
						// here fails the cast.
						stack.Push(((string)stack.Pop()).Trim());
						break;
					case EOpCode.CRND2:
						d1 = (double)stack.Pop();
						d2 = (double)stack.Pop();
						if (d1 <= 0 || d2 <= 0)
							stack.Push(0.0);
						else {
							double sum = 0;
							if (this.fRandom == null)
								this.fRandom = new Random();
							// Rolls a dice with d2 sides, d1 times, and sums the results.
							for (int j=(int)d1; j>0; j--)
								sum += fRandom.Next(1, (int)d2 + 1);
							stack.Push(sum);
						}
						break;
					case EOpCode.CTIMES:
						stack.Push((double)stack.Pop() * (double)stack.Pop());
						break;
					case EOpCode.CDIV:
						d1 = (double)stack.Pop();
						if (d1 == 0)
							EvalError(stack, ERR_DIV0);
						stack.Push((double)stack.Pop()/d1);
						break;
					case EOpCode.CREM:
						d1 = (double)stack.Pop();
						d2 = (double)stack.Pop();
						if (d1 == 0)
							EvalError(stack, ERR_DIV0);
						// Floored remainder: the result takes the sign of the divisor. For
						// example, -7 mod 3 = -7 - floor(-2.33)*3 = -7 + 9 = 2.
						stack.Push(d2 - Math.Floor(d2 / d1) * d1);
						break;
					case EOpCode.CADD:
						op1 = stack.Pop();
						op2 = stack.Pop();
						// Adds only when both operands are numbers. Otherwise both are joined as
						// text, so "'a'+1" gives "a1".
						if (op1 is double && op2 is double)
							stack.Push((double)op1 + (double)op2);
						else
							stack.Push(op2.ToString()+op1.ToString());
						break;
					case EOpCode.CSUB:
						d1 = (double)stack.Pop();
						stack.Push((double)stack.Pop() - d1);
						break;
					case EOpCode.CMAX:
						stack.Push(Math.Max((double)stack.Pop(), (double)stack.Pop()));
						break;
					case EOpCode.CMIN:
						stack.Push(Math.Min((double)stack.Pop(), (double)stack.Pop()));
						break;
					case EOpCode.CLT:
						op1 = stack.Pop();
						op2 = stack.Pop();
						// Two numbers compare numerically. Anything else compares as
						// case-insensitive invariant text, so "'ABC'='abc'" is true.
						if (op1 is double && op2 is double)
							stack.Push((double)op2 < (double)op1 ? 1.0 : 0.0);
						else
							stack.Push(string.Compare(op2.ToString(), op1.ToString(), true, System.Globalization.CultureInfo.InvariantCulture) < 0 ? 1.0 : 0.0);
						break;
					case EOpCode.CLE:
						op1 = stack.Pop();
						op2 = stack.Pop();
						if (op1 is double && op2 is double)
							stack.Push((double)op2 <= (double)op1 ? 1.0 : 0.0);
						else
							stack.Push(string.Compare(op2.ToString(), op1.ToString(), true, System.Globalization.CultureInfo.InvariantCulture) <= 0 ? 1.0 : 0.0);
						break;
					case EOpCode.CGT:
						op1 = stack.Pop();
						op2 = stack.Pop();
						if (op1 is double && op2 is double)
							stack.Push((double)op2 > (double)op1 ? 1.0 : 0.0);
						else
							stack.Push(string.Compare(op2.ToString(), op1.ToString(), true, System.Globalization.CultureInfo.InvariantCulture) > 0 ? 1.0 : 0.0);
						break;
					case EOpCode.CGE:
						op1 = stack.Pop();
						op2 = stack.Pop();
						if (op1 is double && op2 is double)
							stack.Push((double)op2 >= (double)op1 ? 1.0 : 0.0);
						else
							stack.Push(string.Compare(op2.ToString(), op1.ToString(), true, System.Globalization.CultureInfo.InvariantCulture) >= 0 ? 1.0 : 0.0);
						break;
					case EOpCode.CEQ:
						op1 = stack.Pop();
						op2 = stack.Pop();
						if (op1 is double && op2 is double)
							stack.Push((double)op2 == (double)op1 ? 1.0 : 0.0);
						else
							stack.Push(string.Compare(op2.ToString(), op1.ToString(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 ? 1.0 : 0.0);
						break;
					case EOpCode.CNE:
						op1 = stack.Pop();
						op2 = stack.Pop();
						if (op1 is double && op2 is double)
							stack.Push((double)op2 != (double)op1 ? 1.0 : 0.0);
						else
							stack.Push(string.Compare(op2.ToString(), op1.ToString(), true, System.Globalization.CultureInfo.InvariantCulture) != 0 ? 1.0 : 0.0);
						break;
					case EOpCode.CAND:
						stack.Push(((double)stack.Pop() != 0 & (double)stack.Pop() != 0) ? 1.0 : 0.0);
						break;
					case EOpCode.COR:
						stack.Push(((double)stack.Pop() != 0 | (double)stack.Pop() != 0) ? 1.0 : 0.0);
						break;
					// All three arguments are already evaluated, so both branches run before one
					// is chosen. Pop order is the false value, then the true value, then the
					// condition.
					case EOpCode.CIF:
						op1 = stack.Pop();
						op2 = stack.Pop();
						if ((double)stack.Pop() != 0)
							stack.Push(op2);
						else
							stack.Push(op1);
						break;
					case EOpCode.CWHERE:
						// Pops only the last argument and tests it. The first argument stays on
						// the stack as the value, for example "where(x, x>0)".
						if ((double)stack.Pop() == 0)
							EvalError(stack, ERR_WhereFalse);
						// no value either way
						break;
					case EOpCode.CUSER:
						countParam = (int)this.fOutput[i++];
						op1 = this.fOutput[i++];
						op2 = null;
						// Checked before popping, so a bad count reports an empty stack instead of
						// throwing from Stack.Pop.
						if (stack.Count < countParam)
							EvalError(stack, ERR_STKEMPTY);
						bool check = false;
						if (this.fValue != null) {
							if (countParam <= 0)
								check = this.fValue(this.fCallbackData, op1, null, out op2);
							else {
								parameters = new object[countParam];
								// Popped in reverse so that parameters[0] holds the first argument
								// as written.
								for (int j=countParam-1; j>=0; j--)
									parameters[j] = stack.Pop();
								check = this.fValue(this.fCallbackData, op1, parameters, out op2);
							}
						}
						// OnValue missing or returning false both end evaluation with an error.
						if (!check)
							EvalError(stack, ERR_NOCALLBACK);
						stack.Push(op2);
						break;
					default:
						// CDERIV, CINTO, CINTC, no current implementation
						EvalError(stack, ERR_EVALEXPR);
						break;
				}
			} while (i < this.fOutput.Count);
			// Reached only if the code runs out without CEND, which Compile never produces.
			return null;
		}
		private static double ArcCosh(double x) {
			if (x < 1)
				return 0; //!!! error source
			else if (x > 1e10) // avoid overflow
				return Math.Log(2)+Math.Log(x);
			else
				return Math.Log(x+Math.Sqrt((x-1)*(x+1)));
		}
		/// <summary>
		/// Odd symmetry: negative arguments use -asinh(-x).
		/// </summary>
		private static double ArcSinh(double x) {
			if (x == 0)
				return 0;
			else if (x < 0)
				return -ArcSinh(-x);
			double temp;
			if (x > 1e10) // avoid overflow
				temp = Math.Log(2)+Math.Log(x);
			else
				temp = x*x;
			// x²/(1+sqrt(1+x²)) equals sqrt(1+x²)-1, so this is ln(x + sqrt(1+x²)).
			return Math.Log(x+1+temp/(1+Math.Sqrt(1+temp)));
		}
		// return double.MaxValue if too large for tan
		private static double ArcTanh(double x) {
			if (x == 0)
				return 0;
			else if (x < 0)
				return -ArcTanh(-x);
			else if (x >= 1)
				return double.MaxValue; //!!! error source
			// 2x/(1-x)+1 equals (1+x)/(1-x). For example, x=0.5 gives 0.5*ln 3 ≈ 0.549.
			return 0.5*Math.Log(2*x/(1-x)+1);
		}
		#endregion
	}
}
