/*
 * Exposes one Subversion log entry's revision, author, time and message for display, plus a
 * settable isActive flag.
 */
using System;
using System.ComponentModel;
using SharpSvn;

namespace PricingEditor {
	public class SvnLogViewModel : INotifyPropertyChanged {
		public event PropertyChangedEventHandler PropertyChanged;
		
		public SvnLogViewModel(SvnLogEventArgs log) {
			this.log = log;
		}
		
		private SvnLogEventArgs log;
		
		public long revision {
			get {
				return log.Revision;
			}
		}
		
		public string author {
			get {
				return log.Author;
			}
		}
		
		public DateTime time {
			get {
				return log.Time;
			}
		}
		
		/// <summary>
		/// A missing message becomes an empty string, and surrounding whitespace is removed.
		/// </summary>
		public string logMessage {
			get {
				return (log.LogMessage ?? string.Empty).Trim();
			}
		}
		
		public bool isActive { get; set; }
	}
}
