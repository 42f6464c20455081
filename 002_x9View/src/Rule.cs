/*
 * Parses a small rule language into a tree of operand nodes and evaluates that tree against a list
 * of records. ParseRule must run first. Parse scans the text with a character state machine,
 * pushing each literal, field reference and operator to the front of a list and parsing each
 * parenthesised group recursively into one node; it then binds operators to their neighbours.
 * IsMatch walks the tree: logic and negation nodes combine child matches, and comparison nodes ask
 * the left operand to compare itself with the right one.
 */
using System;
using System.Collections;
using System.Collections.Generic;

namespace x9View
{
	public class Rule
	{
		/// <summary>
		/// Root of the parsed tree; it stays null until ParseRule yields a node, and IsMatch
		/// returns false while it is null.
		/// </summary>
		private Operand rule = null;
		
		public Rule()
		{
		}

		/// <summary>
		/// Malformed text throws FormatException. Text with no tokens, such as only spaces, leaves
		/// the rule null and returns false.
		/// </summary>
		public bool ParseRule(string exp)
		{
			rule = Parse(0,exp);
			return rule != null; 
		}
		/// <summary>
		/// Pushes to the front, so the list ends up in reverse source order: stack[i+1] is the
		/// token written to the left of stack[i], and stack[i-1] is the one to its right. A null
		/// operand, as from an empty group "()", is dropped.
		/// </summary>
		static void Add(int level, List<Operand> stack, Operand operand) {
			if (operand != null) {
				stack.Insert(0, operand);
			}
		}
		private Operand Parse(int level, string exp)
		{
			List<Operand> stack = new List<Operand>();
			const int _start_ = 0;
			const int _paren_ = 1;
			const int _quot_ = 2;
			const int _num1_ = 3;
			const int _num2_ = 4;
			const int _recfld_ = 5;
			const int _bang_ = 6;
			const int _relat_ = 7;
			const int _logic_ = 8;
			const int _negation_ = 9;
			const int _fieldIndxInit = 10;
			const int _fieldIndxSet = 11;

			// start marks where the current token's text begins; recnum and idx hold a field
			// reference's record number and selector until its field number is read.
			int step=0, state=_start_, start=0;
			int orig_level = level;
			string recnum = "";
			char idx='0';
			while (step<exp.Length)
			{
				char ch = exp[step];
				switch (state)
				{
					case _start_:
						if (ch==')') throw new FormatException("( expected");

						// '(', '"' and a sign fall through to ++step, so the next state starts
						// after that character. A digit and the operator characters break without
						// advancing, so their state sees the character again. Any other character,
						// such as a space, is skipped.
						if (ch=='(')
						{
							start=step+1;state=_paren_;level++;
						}
						else if (ch=='"')
						{
							start=step+1;state=_quot_;
						}
						else if (ch=='+' || ch=='-')
						{
							start=step; state=_num1_;
						}
						else if (char.IsDigit(ch))
						{
							start=step; state=_num1_;
							break;
						}
						else if (ch=='!')
						{
							state=_bang_;
							// '!' is only valid as "!="; step now sits on '=', which the _bang_
							// state consumes.
							if (++step==exp.Length || exp[step]!='=')
								throw new FormatException("= expected");
							break;
						}
						else if (ch=='>' || ch=='<' || ch=='=')
						{
							state = _relat_;
							break;
						}
						else if (ch=='|' || ch=='&')
						{
							state = _logic_;
							break;
						}
						else if (ch=='~')
						{
							state = _negation_;
							break;
						}
						++step;
						break;

					case _paren_:
						if (ch=='(') level++;
						else if (ch==')')
						{
							// Example: for "(a(b))" at level 0, the inner ')' takes level from 2
							// to 1 and the outer one from 1 to 0. Only the outer ')' hands "a(b)"
							// to the recursive parse.
							if (--level==orig_level)
							{
								Add(level, stack, Parse(level+1,exp.Substring(start,step-start)));
								state = _start_;
							}
						}
						// Reaching the end while still inside a group means the ')' is missing.
						if (++step==exp.Length && state==_paren_) throw new FormatException(") expected");
						break;
						
					case _quot_:
						// Everything up to the next '"' is the literal text; a quote cannot appear
						// inside it.
						if (ch=='"')
						{
							Add(level, stack, new StringValue(exp.Substring(start,step-start)));
							state=_start_;
							++step;
						}
						else if (++step==exp.Length) throw new FormatException("\" expected");
						break;
						
					// A run of digits, possibly signed, is a number; when it is followed by ',' or
					// '[', it is instead the record number of a field reference such as "25,3" or
					// "25[n],3".
					case _num1_:
						if (ch=='.')
						{
							state=_num2_;
							step++;
						}
						else if (ch==',') 
						{
							recnum = exp.Substring(start, step - start);
							start = step + 1; 
							state = _recfld_;
							if (++step==exp.Length) throw new FormatException("field index expected");
						}
						else if (ch=='[') 
						{
							recnum = exp.Substring(start, step - start);
							start = step + 1; 
							state = _fieldIndxInit;
							if (++step==exp.Length) throw new FormatException("record index specifier expected");
						}
						else if (char.IsDigit(ch) && ++step!=exp.Length) break;
						else
						{
							// The number ends either at the first non-digit, which is left for
							// _start_ to read, or at the end of the text, where step has already
							// passed the last digit. Example: "12>" gives IntegerValue 12, and '>'
							// is then read again.
							long l;
							if (!(long.TryParse(exp.Substring(start,step-start), out l))) throw new FormatException("bad number format");
							Add(level, stack, new IntegerValue(l));
							state=_start_;
						}
						break;

					case _num2_:
						if (char.IsDigit(ch) && ++step!=exp.Length) break;
						else
						{
							double d;
							if (!(double.TryParse(exp.Substring(start,step-start), out d))) throw new FormatException("bad number format");
							Add(level, stack, new DoubleValue(d));
							state=_start_;
						}
						break;

					// Example: "25,3" leaves recnum "25" and start at '3'; the end of the text
					// closes the digits and yields Element(25, 3, '0'). idx is reset so that the
					// next reference without brackets uses '0' again.
					case _recfld_:
						if (char.IsDigit(ch) && ++step!=exp.Length) break;
						else
						{
							int r,f;
							if (!(int.TryParse(recnum, out r)) || !(int.TryParse(exp.Substring(start,step-start), out f))) throw new FormatException("invalid rec,fld pair");
							Add(level, stack, new Element(r, f, idx));
							idx = '0';
							state=_start_;
						}
						break;

					case _bang_:
						Add(level, stack, new Comparison(Op.ne));
						step++;
						state=_start_;
						break;

					// Each of '>', '<' and '=' is a token on its own; "!=" is the only
					// two-character operator.
					case _relat_:
						switch (ch)
						{
							case '>': Add(level, stack, new Comparison(Op.gt)); break;
							case '<': Add(level, stack, new Comparison(Op.lt)); break;
							case '=': Add(level, stack, new Comparison(Op.eq)); break;
						}
						step++;
						state=_start_;
						break;

					case _logic_:
						switch (ch)
						{
							case '&': Add(level, stack, new LogicOp(Op.and)); break;
							case '|': Add(level, stack, new LogicOp(Op.or)); break;
						}
						step++;
						state=_start_;
						break;

					case _negation_:
						Add(level, stack, new UnaryExpression(Op.not));
						step++;
						state=_start_;
						break;

					// Exactly one character is accepted between '[' and ']'; it must be '0' or 'n'
					// and must be followed by more text. Example: "25[]" reads '[' as the selector
					// and throws, and "25[0n]" throws at 'n'.
					case _fieldIndxInit:
						if (ch == ']')
						{
							idx = exp[step - 1];
							state = _fieldIndxSet;
							if (idx == '0' || idx == 'n')
								if (++step != exp.Length)
									break;
							throw new FormatException("field index expected");
						}
						else
						{
							if (step - start <= 0 && ++step != exp.Length)
								break;
							throw new FormatException("record index specifier expected (0 or n)");
						}

					// The selector must be followed directly by ',' and a field number, as in
					// "25[n],3".
					case _fieldIndxSet:
						if (ch == ',')
						{
							start = step + 1;
							state = _recfld_;
						}
						if (ch != ',' || ++step == exp.Length)
						{
							throw new FormatException("field index expected");
						}
						break;
				}
			}

			// Comparisons take their neighbours as operands; logic ops bind only when both
			// neighbours are already expressions, and after a negation has taken the left one; a
			// negation takes the expression that follows it. The pass restarts after each bind
			// until nothing changes.
			bool fin = false;
			// Example: "1,1=1 & 1,2=2 | 1,3=3" binds the three comparisons first, then '|' once
			// both its neighbours are comparisons, then '&', giving and(1,1=1, or(1,2=2, 1,3=3)).
			// Logic operators thus have equal precedence and group from the right.
			while (!fin)
			{
				fin = true;
				for (int i=0; i<stack.Count; ++i)
				{
					if (stack[i] is Comparison)
					{
						Comparison c = stack[i] as Comparison;
						if (c.L==null && c.R==null)
						{
							Operand l = (i < stack.Count - 1) ? stack[i+1] : null;
							Operand r = (i > 0) ? stack[i-1] : null;
							// Neither neighbour may be a Comparison or LogicOp node, bound or not,
							// so a parenthesised comparison cannot itself be compared; values,
							// field references and negations are accepted.
							if (l == null || l.GetType() == typeof(Comparison) || l.GetType() == typeof(LogicOp))
								throw new FormatException("l-value required");
							else if (r == null || r.GetType() == typeof(Comparison) || r.GetType() == typeof(LogicOp))
								throw new FormatException("r-value required");
							else
							{
								c.L = l;
								stack.Remove(l);
								c.R = r;
								stack.Remove(r);
								fin=false;
								break;
							}
						}
					}
					else if (stack[i] is LogicOp)
					{
						LogicOp c = stack[i] as LogicOp;
						if (c.L == null && c.R == null)
						{
							Operand l = (i < stack.Count - 1) ? stack[i+1] : null;
							Operand r = (i > 0) ? stack[i-1] : null;
							if (l == null)
								throw new FormatException("l-value required");
							else if (l.IsExpression && !(i < stack.Count - 2 && stack[i+2] is UnaryExpression && ((UnaryExpression)stack[i+2]).L == null))
							{
								if (r == null)
									throw new FormatException("r-value required");
								else if (r.IsExpression)
								{
									c.L = l;
									stack.Remove(l);
									c.R = r;
									stack.Remove(r);
									fin=false;
									break;
								}
							}
						}
					}
					else if (stack[i] is UnaryExpression && ((UnaryExpression)stack[i]).L == null)
					{
						Operand r = (i > 0) ? stack[i-1] : null;
						if (r == null || !r.IsExpression)
							throw new FormatException("r-value required");
						((UnaryExpression)stack[i]).L = r;
						stack.Remove(r);
						fin=false;
						break;
					}
				}
			}
			return (stack.Count>0) ? stack[0] : null;
		}
		public bool IsMatch(IList components)
		{
			if (rule == null) return false;
			return rule.IsMatch(components);
		}
	}

	/// <summary>
	/// Base of every tree node. Compare(components, Operand) dispatches on the exact runtime type
	/// of the right operand to a typed overload, and the left operand's override of that overload
	/// does the work. Pairs with no override, such as an integer against a string, give Result.xx,
	/// which no comparison operator accepts.
	/// </summary>
	abstract class Operand
	{
		public abstract void Dump(string prefix);
		public virtual bool IsExpression {get {return false;}}

		public virtual bool IsMatch(IList components){return false;}
		public virtual Result Compare(IList components, Element r) {return Result.xx;}
		public virtual Result Compare(IList components, IntegerValue r) {return Result.xx;}
		public virtual Result Compare(IList components, DoubleValue r) {return Result.xx;}
		public virtual Result Compare(IList components, StringValue r) {return Result.xx;}
		public virtual Result Compare(IList components, Operand r)
		{
			Type o = r.GetType();
			if (o == typeof(Element)) return Compare(components, r as Element);
			else if (o == typeof(IntegerValue)) return Compare(components, r as IntegerValue);
			else if (o == typeof(DoubleValue)) return Compare(components, r as DoubleValue);
			else if (o == typeof(StringValue)) return Compare(components, r as StringValue);
			else return Result.xx;
		}
	}

	class Element : Operand
	{
		private int record, field;
		private char idx;
		public Element(int r, int f, char i){record = r; field = f; idx = i;}
		public override void Dump(string prefix)
		{
			Console.WriteLine(prefix+record.ToString()+"["+idx+"], "+field.ToString());
		}
		/// <summary>
		/// Returns the text of the 1-based field number from a component whose RecordNumber equals
		/// record. With selector '0' the scan stops at the first such record; with 'n' it runs to
		/// the end, so the last one wins. The result is null when no record matches or the field
		/// number is out of range.
		/// </summary>
		public string GetValue(IList components)
		{
			string v = null;
			FieldData fd = null;
			int recCount = 0;
			foreach (x9EnumerableObject o in components)
			{
				BaseRecord br = o as BaseRecord;
				// field must be from 1 to FieldCount; other values never match.
				if (br != null && br.RecordNumber == record && field >= 1 && field <= br.FieldCount)
				{
					fd = br[field - 1];
					if (idx == '0')
					{
						if (recCount++ == 0)
						{
							break;
						}
					}
				}
			}
			if (fd != null) v = fd.Text;
			return v;
		}

		/// <summary>
		/// Compares the two field texts with string.CompareTo, which is culture-sensitive and not
		/// numeric, so "9" is greater than "10".
		/// </summary>
		override public Result Compare(IList components, Element r)
		{
			Result res = Result.xx;
			string lVal = GetValue(components);
			string rVal = r.GetValue(components);
			if (lVal != null && rVal != null)
			{
				int lr = lVal.CompareTo(rVal);
				if (lr < 0) res = Result.lt;
				else if (lr > 0) res = Result.gt;
				else res = Result.eq;
			}
			return res;
		}

		/// <summary>
		/// The field text must parse as a long, so "000125" equals 125; text that does not parse
		/// gives Result.xx.
		/// </summary>
		override public Result Compare(IList components, IntegerValue r)
		{
			Result res = Result.xx;
			string lVal = GetValue(components);
			long lv;
			if (lVal != null && long.TryParse(lVal, out lv))
			{
				if (lv < r.Value) res = Result.lt;
				else if (lv > r.Value) res = Result.gt;
				else res = Result.eq;
			}
			return res;
		}

		override public Result Compare(IList components, DoubleValue r)
		{
			Result res = Result.xx;
			string lVal = GetValue(components);
			double lv;
			if (lVal != null && double.TryParse(lVal, out lv))
			{
				if (lv < r.Value) res = Result.lt;
				else if (lv > r.Value) res = Result.gt;
				else res = Result.eq;
			}
			return res;
		}

		override public Result Compare(IList components, StringValue r)
		{
			Result res = Result.xx;
			string lVal = GetValue(components);
			if (lVal != null)
			{
				int lr = lVal.CompareTo(r.Value);
				if (lr < 0) res = Result.lt;
				else if (lr > 0) res = Result.gt;
				else res = Result.eq;
			}
			return res;
		}
	}

	abstract class Value : Operand
	{
	}

	class IntegerValue : Value
	{
		private long value;
		public IntegerValue(long v){value = v;}
		public long Value{get {return value;}}
		public override void Dump(string prefix)
		{
			Console.WriteLine(prefix+value.ToString());
		}

		/// <summary>
		/// long.TryParse returns false for a null field text, so a missing field gives Result.xx
		/// here too.
		/// </summary>
		override public Result Compare(IList components, Element r)
		{
			Result res = Result.xx;
			long rv;
			if (long.TryParse(r.GetValue(components), out rv))
			{
				if (value < rv) res = Result.lt;
				else if (value > rv) res = Result.gt;
				else res = Result.eq;
			}
			return res;
		}

		override public Result Compare(IList components, IntegerValue r)
		{
			Result res = Result.eq;
			if (value < r.value) res = Result.lt;
			else if (value > r.value) res = Result.gt;
			return res;
		}

		override public Result Compare(IList components, DoubleValue r)
		{
			Result res = Result.eq;
			double lv = value;
			if (lv < r.Value) res = Result.lt;
			else if (lv > r.Value) res = Result.gt;
			return res;
		}
	}
	
	class DoubleValue : Value
	{
		private double value;
		public DoubleValue(double v){value = v;}
		public double Value{get {return value;}}
		public override void Dump(string prefix)
		{
			Console.WriteLine(prefix+value.ToString());
		}

		override public Result Compare(IList components, Element r)
		{
			Result res = Result.xx;
			double rv;
			if (double.TryParse(r.GetValue(components), out rv))
			{
				if (value < rv) res = Result.lt;
				else if (value > rv) res = Result.gt;
				else res = Result.eq;
			}
			return res;
		}

		override public Result Compare(IList components, IntegerValue r)
		{
			Result res = Result.eq;
			double rv = r.Value;
			if (value < rv) res = Result.lt;
			else if (value > rv) res = Result.gt;
			return res;
		}

		override public Result Compare(IList components, DoubleValue r)
		{
			Result res = Result.eq;
			if (value < r.Value) res = Result.lt;
			else if (value > r.Value) res = Result.gt;
			return res;
		}
	}

	class StringValue : Value
	{
		private string value;
		public StringValue(string v){value = v;}
		public string Value{get {return value;}}
		public override void Dump(string prefix)
		{
			Console.WriteLine(prefix+value);
		}

		/// <summary>
		/// StringValue has no overloads for numbers, so a string literal against an integer or
		/// double falls back to the base class and gives Result.xx.
		/// </summary>
		override public Result Compare(IList components, Element r)
		{
			Result res = Result.xx;
			string rv = r.GetValue(components);
			if (rv != null)
			{
				int lg = value.CompareTo(rv);

				if (lg < 0) res = Result.lt;
				else if (lg > 0) res = Result.gt;
				else res = Result.eq;
			}
			return res;
		}
		override public Result Compare(IList components, StringValue r)
		{
			Result res = Result.eq;

			int lg = value.CompareTo(r.Value);
			if (lg < 0) res = Result.lt;
			else if (lg > 0) res = Result.gt;

			return res;
		}
	}

	abstract class Expression : Operand
	{
		protected Op op;
		public override bool IsExpression {get {return true;}}
	}

	class BinaryExpression : Expression
	{
		private Operand l,r;
		public BinaryExpression(Op _op)
		{
			op = _op;
		}
		public Operand R{get{return r;} set{r = value;}}
		public Operand L{get{return l;} set{l = value;}}
		public override void Dump(string prefix)
		{
			Console.WriteLine(prefix+op.ToString());
			l.Dump(prefix+"  ");
			r.Dump(prefix+"  ");
		}

		/// <summary>
		/// Asks L to compare itself with R and maps the three-way result onto the operator.
		/// Result.xx matches none of them, so "!=" is false, just like "=", when either side is
		/// missing or unparsable.
		/// </summary>
		override public bool IsMatch(IList components)
		{
			bool m = false;
			Result res = L.Compare(components, R);
			switch (op)
			{
				case Op.lt:
					m = (res == Result.lt);
					break;

				case Op.eq:
					m = (res == Result.eq);
					break;

				case Op.ne:
					m = (res == Result.lt || res == Result.gt);
					break;

				case Op.gt:
					m = (res == Result.gt);
					break;
			}
			return m;
		}
	}

	class Comparison : BinaryExpression
	{
		public Comparison(Op _op) : base(_op){}
	}

	class LogicOp : BinaryExpression
	{
		public LogicOp(Op _op) : base(_op){}
		override public bool IsMatch(IList components)
		{
			bool m = false;
			switch (op)
			{
				case Op.and:
					m = (this.L.IsMatch(components) && this.R.IsMatch(components));
					break;

				case Op.or:
					m = (this.L.IsMatch(components) || this.R.IsMatch(components));
					break;
			}
			return m;
		}
	}

	class UnaryExpression : Expression
	{
		private Operand l;
		public UnaryExpression(Op _op){op = _op;}
		public Operand L{get{return l;} set{l = value;}}
		public override void Dump(string prefix)
		{
			Console.WriteLine(prefix+op.ToString());
			l.Dump(prefix+"  ");
		}

		/// <summary>
		/// Negates the child's match, so ~(1,1=5) is also true when no record 1 exists.
		/// </summary>
		override public bool IsMatch(IList components)
		{
			bool m = false;
			if (op == Op.not)
			{
				m = (!this.L.IsMatch(components));
			}
			return m;
		}
	}

}
