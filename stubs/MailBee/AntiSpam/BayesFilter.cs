// Stand-in for the mail component library the Security programs were written against.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading.Tasks;
using MailBee.Mime;

namespace MailBee.AntiSpam
{
	/// <summary>
	/// A naive Bayesian spam filter over the words of a message (sender, subject, body). It counts,
	/// for each class, how many trained messages hold each word; a message's score is the combined
	/// spam probability of its words, 0..100. A word never seen counts 0.5, so an untrained filter
	/// scores every message 50.
	/// </summary>
	public class BayesFilter
	{
		private class Corpus
		{
			public int Messages;
			public readonly Dictionary<string, int> Words = new Dictionary<string, int>();
		}

		private const string Header = "BayesFilter database 1";
		private static readonly Regex WordPattern = new Regex(@"[\p{L}\p{N}][\p{L}\p{N}'$!.-]*[\p{L}\p{N}$!]", RegexOptions.Compiled);

		private Corpus spam = new Corpus();
		private Corpus nonSpam = new Corpus();

		public BayesFilter()
		{
			Global.CheckLicense(Global.LicenseKey, SaveKeyWinApp.ProductsMask.BayesFilter);
		}

		/// <summary>The message's spam score: above 66 spam, below 34 not spam.</summary>
		public int ScoreMessage(MailMessage msg)
		{
			// Naive Bayes in log-odds: the words are taken as independent, equal priors.
			double logOdds = 0;
			lock (this)
				foreach (string word in Words(msg))
				{
					double p = WordSpamProbability(word);
					logOdds += Math.Log(p / (1 - p));
				}
			return (int)Math.Round(100 / (1 + Math.Exp(-logOdds)));
		}

		/// <summary>Adds the message's words to the spam or the non-spam counts.</summary>
		public void TrainFilter(MailMessage msg, bool isSpam)
		{
			Corpus corpus = isSpam ? spam : nonSpam;
			lock (this)
			{
				corpus.Messages++;
				foreach (string word in Words(msg))
				{
					int n;
					corpus.Words.TryGetValue(word, out n);
					corpus.Words[word] = n + 1;
				}
			}
		}

		/// <summary>Replaces the trained counts with the two files; a missing file counts as empty.</summary>
		public Task LoadDatabaseAsync(string spamDatabasePath, string nonSpamDatabasePath)
		{
			return Task.Run(() =>
			{
				Corpus s = Read(spamDatabasePath), n = Read(nonSpamDatabasePath);
				lock (this)
				{
					spam = s;
					nonSpam = n;
				}
			});
		}

		public Task SaveDatabaseAsync(string spamDatabasePath, string nonSpamDatabasePath)
		{
			return Task.Run(() =>
			{
				lock (this)
				{
					Write(spamDatabasePath, spam);
					Write(nonSpamDatabasePath, nonSpam);
				}
			});
		}

		// Robinson's smoothed probability that a message holding the word is spam: the share of
		// spam among the trained messages holding it, pulled towards 0.5 while it is seldom seen.
		private double WordSpamProbability(string word)
		{
			int b, g;
			spam.Words.TryGetValue(word, out b);
			nonSpam.Words.TryGetValue(word, out g);
			double p = 0.5;
			if (b + g > 0)
			{
				double bad = (double)b / Math.Max(spam.Messages, 1), good = (double)g / Math.Max(nonSpam.Messages, 1);
				double f = bad / (bad + good);
				p = (0.5 + (b + g) * f) / (1 + b + g);
			}
			return Math.Min(0.99, Math.Max(0.01, p));
		}

		private static HashSet<string> Words(MailMessage msg)
		{
			string text = msg.From.AsString + " " + msg.Subject + " " + msg.BodyPlainText + " " +
				Regex.Replace(msg.BodyHtmlText, "<[^>]*>", " ");
			var words = new HashSet<string>();
			foreach (Match m in WordPattern.Matches(text.ToLowerInvariant()))
				if (m.Length <= 40)
					words.Add(m.Value);
			return words;
		}

		private static Corpus Read(string path)
		{
			var corpus = new Corpus();
			if (!File.Exists(path))
				return corpus;
			try
			{
				string[] lines = File.ReadAllLines(path, Encoding.UTF8);
				if (lines.Length < 2 || lines[0] != Header)
					throw new MailBeeException("The file " + path + " is not a spam filter database.");
				corpus.Messages = int.Parse(lines[1]);
				foreach (string line in lines.Skip(2))
				{
					int tab = line.LastIndexOf('\t');
					corpus.Words[line.Substring(0, tab)] = int.Parse(line.Substring(tab + 1));
				}
			}
			catch (Exception ex) when (!(ex is MailBeeException))
			{
				throw new MailBeeException("The spam filter database " + path + " could not be read: " + ex.Message, ex);
			}
			return corpus;
		}

		private static void Write(string path, Corpus corpus)
		{
			var lines = new List<string> { Header, corpus.Messages.ToString() };
			lines.AddRange(corpus.Words.Select(w => w.Key + "\t" + w.Value));
			try
			{
				File.WriteAllLines(path, lines, new UTF8Encoding(false));
			}
			catch (Exception ex) when (ex is IOException || ex is UnauthorizedAccessException)
			{
				throw new MailBeeException("The spam filter database " + path + " could not be written: " + ex.Message, ex);
			}
		}
	}
}
