// Stand-in for the phone's mail client (Microsoft.WindowsMobile.PocketOutlook), a host program that
// is not here. The mail store is a folder: POCKETOUTLOOK_STORE (environment), else "Outlook" beside
// the program. Each subfolder is an account; Send leaves the message as an .eml file in
// <store>/<account>/Outbox.
using System;
using System.Collections.Generic;
using System.IO;
using System.Net.Mail;

namespace Microsoft.WindowsMobile.PocketOutlook
{
    public class OutlookSession : IDisposable
    {
        internal static string StorePath
        {
            get
            {
                string store = Environment.GetEnvironmentVariable("POCKETOUTLOOK_STORE");
                if (string.IsNullOrEmpty(store))
                    store = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Outlook");
                return store;
            }
        }

        /// <summary>
        /// The accounts of the store, read when asked.
        /// </summary>
        public EmailAccountCollection EmailAccounts
        {
            get { return new EmailAccountCollection(); }
        }

        /// <summary>
        /// Ends the session; the folder store keeps nothing open between calls.
        /// </summary>
        public void Dispose()
        {
        }
    }

    public class EmailAccountCollection
    {
        private List<EmailAccount> m_accounts = new List<EmailAccount>();

        internal EmailAccountCollection()
        {
            if (!Directory.Exists(OutlookSession.StorePath))
                return;
            string[] folders = Directory.GetDirectories(OutlookSession.StorePath);
            Array.Sort(folders, StringComparer.Ordinal);
            foreach (string folder in folders)
                m_accounts.Add(new EmailAccount(Path.GetFileName(folder)));
        }

        public int Count { get { return m_accounts.Count; } }

        public EmailAccount this[int index] { get { return m_accounts[index]; } }
    }

    public class EmailAccount
    {
        private string m_name;

        internal EmailAccount(string name)
        {
            m_name = name;
        }

        public string Name { get { return m_name; } }
    }

    public class Recipient
    {
        private string m_name;
        private string m_address;

        public Recipient(string name, string address)
        {
            m_name = name;
            m_address = address;
        }

        public string Name { get { return m_name; } }
        public string Address { get { return m_address; } }
    }

    public class RecipientCollection : List<Recipient>
    {
    }

    public class Attachment
    {
        private string m_fileName;

        public Attachment(string fileName)
        {
            m_fileName = fileName;
        }

        public string FileName { get { return m_fileName; } }
    }

    public class AttachmentCollection : List<Attachment>
    {
    }

    public class EmailMessage
    {
        private RecipientCollection m_to = new RecipientCollection();
        private RecipientCollection m_cc = new RecipientCollection();
        private RecipientCollection m_bcc = new RecipientCollection();
        private AttachmentCollection m_attachments = new AttachmentCollection();

        public RecipientCollection To { get { return m_to; } }
        public RecipientCollection CC { get { return m_cc; } }
        public RecipientCollection Bcc { get { return m_bcc; } }
        public AttachmentCollection Attachments { get { return m_attachments; } }
        public string Subject { get; set; }
        public string BodyText { get; set; }

        /// <summary>
        /// Puts the message in the account's outbox. Throws when the account is not in the store,
        /// an address is not an address or an attachment's file is missing. The sender is the
        /// first recipient, as the store keeps no address of its own.
        /// </summary>
        public void Send(string accountName)
        {
            string account = Path.Combine(OutlookSession.StorePath, accountName ?? "");
            if (string.IsNullOrEmpty(accountName) || !Directory.Exists(account))
                throw new ArgumentException("No such account: " + accountName);
            using (MailMessage mail = new MailMessage())
            {
                AddAll(mail.To, m_to);
                AddAll(mail.CC, m_cc);
                AddAll(mail.Bcc, m_bcc);
                if (mail.To.Count + mail.CC.Count + mail.Bcc.Count == 0)
                    throw new InvalidOperationException("The message has no recipient.");
                mail.From = mail.To.Count > 0 ? mail.To[0] : (mail.CC.Count > 0 ? mail.CC[0] : mail.Bcc[0]);
                mail.Subject = Subject ?? "";
                mail.Body = BodyText ?? "";
                mail.BodyEncoding = System.Text.Encoding.UTF8;
                mail.SubjectEncoding = System.Text.Encoding.UTF8;
                foreach (Attachment attachment in m_attachments)
                    mail.Attachments.Add(new System.Net.Mail.Attachment(attachment.FileName));
                string outbox = Path.Combine(account, "Outbox");
                Directory.CreateDirectory(outbox);
                using (SmtpClient client = new SmtpClient("localhost"))
                {
                    client.DeliveryMethod = SmtpDeliveryMethod.SpecifiedPickupDirectory;
                    client.PickupDirectoryLocation = outbox;
                    client.Send(mail);
                }
            }
        }

        private static void AddAll(MailAddressCollection target, RecipientCollection recipients)
        {
            foreach (Recipient recipient in recipients)
                target.Add(new MailAddress(recipient.Address, recipient.Name));
        }
    }
}
