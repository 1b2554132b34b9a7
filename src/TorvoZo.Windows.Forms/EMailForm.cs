using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Net.Mail;
using System.Windows.Forms;
using Torvozo.Helpers;

namespace TorvoZo.Windows.Forms
{
	/// <summary>
	/// A mail to send: sender, addressees, subject, body and attached files, the SMTP client that
	/// sends it, and which parts the user may change or see in the e-mail window.
	/// </summary>
	public class EMail
	{
		public EMail()
		{
			SmtpClient = new SmtpClient();
			AddressesTo = new List<string>();
			AddressesCC = new List<string>();
			AddressesBCC = new List<string>();
			Attachments = new List<string>();
			AddressFromEnabled = true;
			AddressesToEnabled = true;
			AddressesCCVisible = true;
			AddressesBCCVisible = true;
			AttachmentsVisible = true;
		}

		public SmtpClient SmtpClient { get; set; }
		public string AddressFrom { get; set; }
		public List<string> AddressesTo { get; private set; }
		public List<string> AddressesCC { get; private set; }
		public List<string> AddressesBCC { get; private set; }
		/// <summary>
		/// Paths of the files sent with the mail.
		/// </summary>
		public List<string> Attachments { get; private set; }
		public string Subject { get; set; }
		public string Body { get; set; }

		public bool AddressFromEnabled { get; set; }
		public bool AddressesToEnabled { get; set; }
		public bool AddressesCCVisible { get; set; }
		public bool AddressesBCCVisible { get; set; }
		public bool AttachmentsVisible { get; set; }

		public void AddAddressTo(string address)
		{
			AddressesTo.Add(address);
		}

		public void AddAttachment(string fileName)
		{
			Attachments.Add(fileName);
		}

		/// <summary>
		/// Sends the mail through SmtpClient; the attached files stay open only while sending.
		/// </summary>
		public void Send()
		{
			using (MailMessage message = new MailMessage())
			{
				message.From = new MailAddress(AddressFrom);
				foreach (string address in AddressesTo) message.To.Add(address);
				foreach (string address in AddressesCC) message.CC.Add(address);
				foreach (string address in AddressesBCC) message.Bcc.Add(address);
				message.Subject = Subject ?? string.Empty;
				message.Body = Body ?? string.Empty;
				foreach (string fileName in Attachments) message.Attachments.Add(new Attachment(fileName));
				SmtpClient.Send(message);
			}
		}
	}

	/// <summary>
	/// Window to write and send an e-mail. OK sends it; a failure is reported through
	/// SendExceptionOccurred and keeps the window open.
	/// </summary>
	public class EMailForm : SecondaryWindowForm
	{
		private const char cAddressSeparator = ';';
		private EMail _email = new EMail();
		private TableLayoutPanel tableLayoutPanel;
		private TextBox textBoxFrom;
		private TextBox textBoxTo;
		private Button buttonAddTo;
		private TextBox textBoxCC;
		private TextBox textBoxBCC;
		private TextBox textBoxSubject;
		private ListBox listBoxAttachments;
		private TextBox textBoxBody;
		private Label labelCC;
		private Label labelBCC;
		private Label labelAttachments;
		private TextBox textBoxEnterAddress;

		public EMailForm()
		{
			EnterEMailAddressForm = new Form();
			InitializeComponent();
		}

		/// <summary>
		/// The small window in which the user types one more addressee.
		/// </summary>
		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public Form EnterEMailAddressForm { get; private set; }

		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public EMail Email
		{
			get
			{
				ReadFields();
				return _email;
			}
			set
			{
				_email = value ?? new EMail();
				ShowFields();
			}
		}

		public event EventHandler<ExceptionEventArgs> SendExceptionOccurred;

		protected virtual void OnSendExceptionOccurred(ExceptionEventArgs e)
		{
			if (SendExceptionOccurred != null)
			{
				SendExceptionOccurred(this, e);
			}
		}

		protected override void OnFormClosing(FormClosingEventArgs e)
		{
			base.OnFormClosing(e);
			if (e.Cancel || DialogResult != DialogResult.OK) return;
			Cursor cursor = Cursor;
			Cursor = Cursors.WaitCursor;
			try
			{
				Email.Send();
			}
			catch (Exception exception)
			{
				e.Cancel = true;
				OnSendExceptionOccurred(new ExceptionEventArgs(exception));
			}
			finally
			{
				Cursor = cursor;
			}
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				EnterEMailAddressForm.Dispose();
			}
			base.Dispose(disposing);
		}

		private void ShowFields()
		{
			textBoxFrom.Text = _email.AddressFrom;
			textBoxFrom.Enabled = _email.AddressFromEnabled;
			textBoxTo.Text = string.Join(cAddressSeparator.ToString(), _email.AddressesTo);
			textBoxTo.Enabled = buttonAddTo.Enabled = _email.AddressesToEnabled;
			textBoxCC.Text = string.Join(cAddressSeparator.ToString(), _email.AddressesCC);
			textBoxCC.Visible = labelCC.Visible = _email.AddressesCCVisible;
			textBoxBCC.Text = string.Join(cAddressSeparator.ToString(), _email.AddressesBCC);
			textBoxBCC.Visible = labelBCC.Visible = _email.AddressesBCCVisible;
			textBoxSubject.Text = _email.Subject;
			textBoxBody.Text = _email.Body;
			listBoxAttachments.Items.Clear();
			foreach (string fileName in _email.Attachments) listBoxAttachments.Items.Add(Path.GetFileName(fileName));
			listBoxAttachments.Visible = labelAttachments.Visible = _email.AttachmentsVisible;
		}

		private void ReadFields()
		{
			_email.AddressFrom = textBoxFrom.Text.Trim();
			SetAddresses(_email.AddressesTo, textBoxTo.Text);
			SetAddresses(_email.AddressesCC, textBoxCC.Text);
			SetAddresses(_email.AddressesBCC, textBoxBCC.Text);
			_email.Subject = textBoxSubject.Text;
			_email.Body = textBoxBody.Text;
		}

		private static void SetAddresses(List<string> addresses, string text)
		{
			addresses.Clear();
			foreach (string address in text.Split(cAddressSeparator))
			{
				if (address.Trim().Length > 0) addresses.Add(address.Trim());
			}
		}

		private void ButtonAddTo_Click(object sender, EventArgs e)
		{
			textBoxEnterAddress.Text = string.Empty;
			if (EnterEMailAddressForm.ShowDialog(this) == DialogResult.OK && textBoxEnterAddress.Text.Trim().Length > 0)
			{
				textBoxTo.Text = textBoxTo.Text.Trim().Length == 0 ? textBoxEnterAddress.Text.Trim()
					: textBoxTo.Text.TrimEnd(' ', cAddressSeparator) + cAddressSeparator + " " + textBoxEnterAddress.Text.Trim();
			}
		}

		private Label AddRow(string caption, Control control, int row)
		{
			Label label = new Label();
			label.Text = caption;
			label.TextAlign = ContentAlignment.MiddleLeft;
			label.Dock = DockStyle.Fill;
			control.Dock = DockStyle.Fill;
			tableLayoutPanel.Controls.Add(label, 0, row);
			tableLayoutPanel.Controls.Add(control, 1, row);
			return label;
		}

		private void InitializeComponent()
		{
			tableLayoutPanel = new TableLayoutPanel();
			textBoxFrom = new TextBox();
			textBoxTo = new TextBox();
			buttonAddTo = new Button();
			textBoxCC = new TextBox();
			textBoxBCC = new TextBox();
			textBoxSubject = new TextBox();
			listBoxAttachments = new ListBox();
			textBoxBody = new TextBox();
			textBoxEnterAddress = new TextBox();
			SuspendLayout();

			tableLayoutPanel.ColumnCount = 3;
			tableLayoutPanel.ColumnStyles.Add(new ColumnStyle(SizeType.Absolute, 90F));
			tableLayoutPanel.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 100F));
			tableLayoutPanel.ColumnStyles.Add(new ColumnStyle(SizeType.Absolute, 34F));
			tableLayoutPanel.RowCount = 7;
			for (int i = 0; i < 6; i++) tableLayoutPanel.RowStyles.Add(new RowStyle(SizeType.Absolute, i == 5 ? 52F : 26F));
			tableLayoutPanel.RowStyles.Add(new RowStyle(SizeType.Percent, 100F));
			tableLayoutPanel.Dock = DockStyle.Fill;
			tableLayoutPanel.Name = "tableLayoutPanel";
			AddRow("From:", textBoxFrom, 0);
			AddRow("To:", textBoxTo, 1);
			buttonAddTo.Text = "...";
			buttonAddTo.Dock = DockStyle.Fill;
			buttonAddTo.Click += ButtonAddTo_Click;
			tableLayoutPanel.Controls.Add(buttonAddTo, 2, 1);
			labelCC = AddRow("CC:", textBoxCC, 2);
			labelBCC = AddRow("BCC:", textBoxBCC, 3);
			AddRow("Subject:", textBoxSubject, 4);
			labelAttachments = AddRow("Attachments:", listBoxAttachments, 5);
			textBoxBody.Multiline = true;
			textBoxBody.ScrollBars = ScrollBars.Vertical;
			textBoxBody.Dock = DockStyle.Fill;
			tableLayoutPanel.Controls.Add(textBoxBody, 0, 6);
			tableLayoutPanel.SetColumnSpan(textBoxBody, 3);
			panelUserControl.Controls.Add(tableLayoutPanel);

			Button buttonEnterOK = new Button();
			buttonEnterOK.Text = "OK";
			buttonEnterOK.DialogResult = DialogResult.OK;
			buttonEnterOK.Dock = DockStyle.Right;
			textBoxEnterAddress.Dock = DockStyle.Fill;
			EnterEMailAddressForm.Controls.Add(textBoxEnterAddress);
			EnterEMailAddressForm.Controls.Add(buttonEnterOK);
			EnterEMailAddressForm.AcceptButton = buttonEnterOK;
			EnterEMailAddressForm.ClientSize = new Size(360, 24);
			EnterEMailAddressForm.FormBorderStyle = FormBorderStyle.FixedToolWindow;
			EnterEMailAddressForm.StartPosition = FormStartPosition.CenterParent;
			EnterEMailAddressForm.ShowInTaskbar = false;
			EnterEMailAddressForm.Name = "EnterEMailAddressForm";

			Name = "EMailForm";
			ResumeLayout(false);
		}
	}
}
