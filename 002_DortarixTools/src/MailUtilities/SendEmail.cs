using System;
using System.Collections;
using System.Linq;
using System.Text.RegularExpressions;
using System.Net;
using System.Net.Mail;

namespace Dortarix.Tools.MailUtilities
{
    /// <summary>
    /// SendEmailInfo
    /// </summary>
    public class SendEmailInfo
    {
        #region Properties

        /// <summary>
        /// To
        /// </summary>
        public string To { get; set; }

        /// <summary>
        /// Subject
        /// </summary>
        public string Subject { get; set; }

        /// <summary>
        /// HTMLBody
        /// </summary>
        public string HTMLBody { get; set; }

        #endregion

        #region Constructor

        /// <summary>
        /// Constructor
        /// </summary>
        public SendEmailInfo()
        {
        }

        #endregion
    }

    /// <summary>
    /// SendEmail
    /// </summary>
    public class SendEmail
    {
        #region Private Static Constants

        /// <summary>
        /// Use SSL
        /// </summary>
        private static bool USE_SSL = false;

        /// <summary>
        /// Smtp Port
        /// </summary>
        private static int SMTP_PORT = 25;

        #endregion
        #region Public methods

        /// <summary>
        /// Send
        /// </summary>
        public static void Send(string mailURL, string mailFrom, string mailUsername, string mailPassword, SendEmailInfo content)
        {
            // Defaults to port 25 and no credential domain; SSL is on when a login is sent.
            Send(mailURL, mailFrom, mailUsername, mailPassword, null, content, USE_SSL || !string.IsNullOrEmpty(mailUsername), SMTP_PORT);
        }

        /// <summary>
        /// Send for on domain
        /// </summary>
        /// <param name="mailURL"></param>
        /// <param name="mailFrom"></param>
        /// <param name="mailUsername"></param>
        /// <param name="mailPassword"></param>
        /// <param name="content"></param>
        public static void Send(string mailURL, string mailFrom, string mailUsername, string mailPassword, string mailDomain, SendEmailInfo content)
        {
            // Same defaults as above, with a domain for the credential.
            Send(mailURL, mailFrom, mailUsername, mailPassword, mailDomain, content, USE_SSL || !string.IsNullOrEmpty(mailUsername), SMTP_PORT);
        }

        /// <summary>
        /// Sends an e-mail with the information received.
        /// </summary>
        public static void Send(string mailURL, string mailFrom, string mailUsername, string mailPassword, SendEmailInfo content, bool useSSL, int mailPort)
        {
            // Same as the full overload with no credential domain.
            Send(mailURL, mailFrom, mailUsername, mailPassword, null, content, useSSL, mailPort);
        }

        /// <summary>
        /// Sends an e-mail with the information received. With optional domain.
        /// </summary>
        public static void Send(string mailURL, string mailFrom, string mailUsername, string mailPassword, string mailDomain, SendEmailInfo content, bool useSSL, int mailPort)
        {
            // Check
            if (string.IsNullOrEmpty(mailURL))
                throw new Exception("No mail url found");
            // Only the server and the content are checked here. A null or malformed sender or
            // recipient fails in the MailAddress constructor instead.
            if (content == null)
                throw new Exception("No mail content found");

            // SmtpClient
            SmtpClient smtpClient = new SmtpClient(mailURL);

            // Mail port
            smtpClient.Port = mailPort;

            // SSL
            smtpClient.EnableSsl = useSSL;

            // Addresses
            MailAddress from = new MailAddress(mailFrom);
            // content.To is parsed as a single MailAddress, so it must hold exactly one recipient.
            MailAddress to = new MailAddress(content.To);

            // Message
            MailMessage mess = new MailMessage(@from, to);

            // Set the message body and send the message
            mess.Body = content.HTMLBody;
            // The body is always sent as HTML.
            mess.IsBodyHtml = true;
            mess.Subject = content.Subject;

            // NetworkCredentials
            if (string.IsNullOrEmpty(mailDomain))
            {
                // Credentials are always set, even when the username and password are empty.
                smtpClient.Credentials = new NetworkCredential(mailUsername, mailPassword);
            }
            else
            {
                // The three-argument form adds the domain to the credential.
                smtpClient.Credentials = new NetworkCredential(mailUsername, mailPassword, mailDomain);
            }

            // Try to send
            try
            {
                // Send
                smtpClient.Send(mess);
            }
            catch (Exception e)
            {
                // Send failures propagate to the caller.
                throw e;
            }
        }

        #endregion
    }

    public class Utility
    {
        /// <summary>
        /// Max length of email field in db.
        /// </summary>
        public const int EmailFieldMaxLength = 512;

        /// <summary>
        /// Gets the email addresses without the display name from a semi-colon delimited email addresses field.
        /// </summary>
        /// <param name="emailAddresses">The semi-colon delimited list of email addresses with display names.</param>
        /// <param name="maxLen">Max length of the string.</param>
        /// <returns>Semi-colon delimited list of email addresses without their display names.</returns>
        public static string GetEmailAddresses(string emailAddresses, int maxLen)
        {
            // Truncation can cut an address in half. Example: maxLen 10 keeps the first 10
            // characters of the result.
            string retVal = GetEmailAddresses(emailAddresses);
            // Null input stays null.
            if (retVal != null && retVal.Length > maxLen)
            {
                retVal = retVal.Substring(0, maxLen);
            }
            // A result shorter than maxLen is returned unchanged.
            return retVal;
        }

        /// <summary>
        /// Gets the email addresses without the display name from a semi-colon delimited email addresses field.
        /// </summary>
        /// <param name="emailAddresses">The semi-colon delimited list of email addresses with display names.</param>
        /// <returns>Semi-colon delimited list of email addresses without their display names.</returns>
        public static string GetEmailAddresses(string emailAddresses)
        {
            try
            {
                if (emailAddresses == null)
                    return emailAddresses;

                // Throws on malformed input before emailAddresses is rebuilt, so the catch then
                // returns the original text.
                string[] emailAddressEntries = ParseAddressList(emailAddresses);
                string result = string.Empty;
                // Rebuilt as normalised entries each ending in ';', which the regex below expects.
                emailAddresses = string.Empty;
                // ParseAddressList returns null for blank input, which leaves the rebuilt string
                // empty and the result empty.
                for (int nCnt = 0; emailAddressEntries != null && nCnt < emailAddressEntries.Length; nCnt++)
                {
                    emailAddresses += emailAddressEntries[nCnt] + ";";
                }
                // Matches bracketed addresses with or without a display name, and bare addresses
                // without brackets.
                string regex = "(?<display>(\"[^\"]*\"))? ?(<(?<address>[^\\s<>]+@[^\\s<>]+)>|(?<address>[^\\s<>;,\"]+@[^\\s<>;,\"]+))(,|;)?";
                // Each match contributes the text inside one bracket pair.
                for (var m = Regex.Match(emailAddresses, regex); m.Success; m = m.NextMatch())
                {
                    var captures = m.Groups["address"].Captures;
                    for (int i = 0; i < captures.Count; i++)
                    {
                        // The output uses ", " as its separator even though the input uses ';'.
                        if (!string.IsNullOrEmpty(result))
                            result += ", ";
                        result += captures[i].Value;
                    }
                }

                return result;
            }
            catch (Exception)
            {
                // After a late failure, this returns the rebuilt ';'-joined list rather than the
                // input.
                return emailAddresses;
            }
        }

        /// <summary>
        /// GetEmailAddresses
        /// </summary>
        public static string GetEmailAddress(string email)
        {
            // Check
            if (email == null)
                return null;

            // Split
            string[] emails = email.Split('<');

            // Get
            string parsedEmail = emails.Length == 2 ? emails[1].Trim().Trim('>') : email.Trim();

            return parsedEmail;
        }

        /// <summary>
        /// ParseAddressList
        /// </summary>
        /// <param name="addressList"></param>
        /// <returns></returns>
        public static string[] ParseAddressList(string addressList)
        {
            // Check
            if (string.IsNullOrEmpty(addressList) || string.IsNullOrEmpty(addressList.Trim()))
                return null;

            // Clean
            addressList = addressList.Trim();

            // Vars
            int beginRecipient = 0, recipientEnd = 0;
            // Set when the current entry is complete and must be emitted at the end of this
            // character.
            bool entryComplete = false;
            // Set when an entry closes at a separator, so the separator is left out of that entry.
            bool endsAtSeparator = false;
            // Returns null for null or blank input, an array otherwise, possibly empty.
            ArrayList recipients = new ArrayList();

            // Process
            while (recipientEnd < addressList.Length)
            {
                // A hand-written scanner: quotes and brackets are skipped as whole units, so
                // commas and semicolons inside them never split an entry.
                char currentCharacter = addressList[recipientEnd];

                switch (currentCharacter)
                {
                    case '"':
                        // A quote as the last character has no partner.
                        if (recipientEnd + 1 >= addressList.Length)
                            throw new Exception("Invalid address list");

                        // Jumps to the closing quote; the loop's increment then moves past it.
                        int closingQuote = addressList.IndexOf('"', recipientEnd + 1);
                        if (closingQuote < 0)
                            throw new Exception("Invalid address list");

                        recipientEnd = closingQuote;
                        break;

                    // Angle brackets end the entry at '>', so text after '>' starts the next
                    // entry.
                    case '<':
                        if (recipientEnd + 1 >= addressList.Length)
                            throw new Exception("Invalid address list");

                        int closingBracket = addressList.IndexOf('>', recipientEnd + 1);
                        if (closingBracket < 0)
                            throw new Exception("Invalid address list");

                        // Holds '<' and the content, without '>'.
                        string address = addressList.Substring(recipientEnd, closingBracket - recipientEnd).Trim();
                        // Brackets without '@' make the whole list invalid.
                        if (address.IndexOf('@') >= 0)
                        {
                            entryComplete = true;
                        }
                        else
                        {
                            // A bracket with no '@', such as "<x>", makes the whole list fail.
                            throw new Exception("Invalid address list");
                        }

                        // The entry is closed at the bracket, including it.
                        recipientEnd = closingBracket;
                        break;

                    // A separator closes an entry only if the text before it contains '@'.
                    // Otherwise, as in "Smith, Ann <a@b>", it stays part of the display name.
                    case ',':
                    case ';':
                        // The separator itself is excluded from the entry.
                        int checkedRecipientEnd = Math.Min(recipientEnd, addressList.Length - 1);
                        // Zero length means the separator directly follows the end of the last
                        // entry, as in "...>;", so the start moves past it.
                        int recipientLen = checkedRecipientEnd - beginRecipient;
                        if (recipientLen > 0)
                        {
                            string recipient = addressList.Substring(beginRecipient, recipientLen).Trim();
                            if (recipient.IndexOf('@') >= 0)
                            {
                                endsAtSeparator = true;
                                entryComplete = true;
                            }
                        }
                        else
                        {
                            // Skips the separator so the next entry starts after it.
                            beginRecipient++;
                        }
                        break;
                }
                // Emits the entry when one closed here or the string ends.
                if (entryComplete || recipientEnd + 1 >= addressList.Length)
                {
                    recipientEnd = Math.Min(recipientEnd, addressList.Length - 1);
                    int count = recipientEnd - beginRecipient + (endsAtSeparator ? 0 : 1);
                    // The Trim removes spaces left after separators.
                    string recipient = addressList.Substring(beginRecipient, count).Trim();
                    // Position 0 is excluded, so "<a@b>" is kept as it is and gets no quoted
                    // display name.
                    if (recipient.LastIndexOf('<') > 0)
                    {
                        // Everything before the last '<' is the display name.
                        string displayName = recipient.Substring(0, recipient.LastIndexOf('<'));
                        // Any quotes around the display name are replaced by a single pair.
                        string tmpAddress = recipient.Substring(displayName.Length).Trim().TrimEnd('>').TrimStart('<');
                        displayName = displayName.Trim().TrimEnd('"').TrimStart('"');
                        // Normalised to "\"name\" <address>", the form the GetEmailAddresses regex
                        // matches.
                        recipient = string.Format("\"{0}\" <{1}>", displayName, tmpAddress);
                    }

                    // Empty entries, such as those from double separators at the end, are dropped.
                    if (!string.IsNullOrEmpty(recipient))
                        recipients.Add(recipient);
                    // The next entry starts right after the closing character.
                    beginRecipient = recipientEnd + 1;
                    endsAtSeparator = false;
                    entryComplete = false;
                }

                // Advancing happens here for every case, including after a quote or bracket jump.
                recipientEnd++;
            }

            // The ArrayList holds only strings, so the cast to string[] always holds.
            return (string[])recipients.ToArray(typeof(string));
        }
    }
}
