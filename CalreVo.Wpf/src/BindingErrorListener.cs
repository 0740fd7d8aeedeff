/*
 * Listens to trace output and picks apart WPF binding error lines that report a missing property.
 * Each complete line becomes a BindingErrorException whose message is the raw text. When the line
 * matches the pattern, the four parsed names are copied onto that exception and a readable summary
 * is queued on the UI dispatcher as a message box. The exception is only created here to carry the
 * parsed fields.
 */
using System;
using System.Windows;
using System.Diagnostics;
using System.Text.RegularExpressions;
using System.Windows.Threading;


namespace CalreVo.Wpf
{
	/// <summary>
	/// Lets you capture binding errors so that you can respond accordingly (usually throw your own exception)
	/// </summary>
	public class BindingErrorListener : TraceListener
	{
		/// <summary>
		/// Capture groups: 1 is the missing property, 2 the source object text, 3 the target
		/// element and 4 the target property. The lazy groups stop at the first closing quote.
		/// </summary>
		const String BindingErrorPattern = @"^BindingExpression path error(?:.+)'(.+)' property not found(?:.+)object[\s']+(.+?)'(?:.+)target element is '(.+?)'(?:.+)target property is '(.+?)'(?:.+)$";

		/// <summary>
		/// Partial writes are dropped, so only text that arrives through WriteLine is parsed.
		/// </summary>
		public override void Write(string s) { }

		public override void WriteLine(string message)
		{
			var exception = new BindingErrorException(message);

			var propertyRegex = Regex.Match(message, BindingErrorPattern);
			// Lines that don't match, such as other kinds of binding errors, produce no message
			// box.
			if (propertyRegex.Success)
			{
				exception.TargetElement = propertyRegex.Groups[3].ToString();
				exception.SourceProperty = propertyRegex.Groups[1].ToString();
				exception.TargetProperty = propertyRegex.Groups[4].ToString();
				exception.SourceObject = propertyRegex.Groups[2].ToString();
				var t = "Binding failed:" + 
					$"Element {exception.TargetElement} Property {exception.TargetProperty} couldn't bind to Source {exception.SourceObject} Property {exception.SourceProperty}";
				// BeginInvoke queues the box on the UI thread so the listener returns without
				// waiting for it. Application.Current must be non-null here.
				Application.Current.Dispatcher.BeginInvoke(DispatcherPriority.Normal, new Action(() => MessageBox.Show(t)));
			}
		}
	}
	/// <summary>
	/// Create custom exception type that can be thrown when a binding error happens
	/// </summary>
	public class BindingErrorException : Exception
	{
		public String SourceObject { get; set; }
		public String SourceProperty { get; set; }
		public String TargetElement { get; set; }
		public String TargetProperty { get; set; }

		public BindingErrorException()
		{
		}

		public BindingErrorException(string message) : base(message)
		{
		}
	}
}
