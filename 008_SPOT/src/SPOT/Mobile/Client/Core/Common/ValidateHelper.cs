/*
 * Input validators for payment cards, locker PINs, email addresses, passwords and phone numbers.
 * Most are single regular-expression tests. The card checks parse values, and any exception inside
 * their try blocks yields false instead of propagating.
 */
using System;
using System.Text.RegularExpressions;

namespace SPOT.Mobile.Client.Core.Common
{
    public static class ValidateHelper
    {

        /// <summary>
        /// Only "MM/YY" is accepted, and the year is read as 20YY. The card passes until the first
        /// day of the following month in local time, and aboutToExpire pulls that cutoff back one
        /// month, so the check fails throughout the expiry month itself. Example: "06/YY" passes
        /// before 1 July of that year, or before 1 June with aboutToExpire. Month "00" or "13"
        /// makes DateTime throw, and null input makes IsMatch throw; both return false.
        /// </summary>
        public static bool CCExpiration(String s, bool aboutToExpire = false)
        {
            Regex cardExpiryRegex = new Regex(@"^[0-9]{2}[/][0-9]{2}$");

            try
            {
                if (cardExpiryRegex.IsMatch(s))
                {
                    int month = int.Parse(s.Split(new char[] { '/' })[0]);
                    int year = int.Parse(s.Split(new char[] { '/' })[1]) + 2000;

                    // A card is valid through the last day of its expiry month.
                    DateTime cardExpiry = new DateTime(year, month, 1, 0, 0, 0).AddMonths(1);
                    if (aboutToExpire)
                    {
                        cardExpiry = cardExpiry.AddMonths(-1);
                    }

                    if (DateTime.Now < cardExpiry)
                    {
                        return (true);
                    }

                }
            }
            catch
            {

            }

            return (false);
        }

        /// <summary>
        /// Digits are read right to left, and nDigit alternates 1, 2 (1 XOR 3 = 2, 2 XOR 3 = 1), so
        /// every second digit is doubled and 9 is subtracted when the product exceeds 9. Example:
        /// "79927398713" sums to 70, which passes. Any non-digit, including a space, throws in
        /// int.Parse and returns false. An empty or all-zero number fails the nCheck &gt; 0 test. A
        /// null string throws, because Length is read before the try.
        /// </summary>
        public static bool CCNumber(String s)
        {
            // LUHN Formula for validation of credit card numbers.

            int weight;
            int nCheck = 0;
            int nDigit = 1;
            int nLength = s.Length;

            try
            {
                while (nLength-- > 0)
                {
                    weight = (int.Parse(s[nLength].ToString()) * nDigit);
                    nCheck += weight - (((weight > 9) ? 1 : 0) * 9);
                    nDigit ^= 3;
                }

                return ((nCheck % 10) == 0 && nCheck > 0);

            }
            catch
            {

            }

            return (false);

        }

        /// <summary>
        /// Only spaces are removed, so hyphens count toward the length checks. Branches are tested
        /// in order and the first prefix-and-length match wins: a 16-digit number starting 6011 is
        /// "DISC", although it also starts with 6 for "MAES". With no match, "UNKN" is returned,
        /// and a null string throws.
        /// </summary>
        public static String CCType(String s)
        {
            String cardType = "UNKN";

            String cardNumberToCheck = s.Replace(" ", "");

            // AMEX = 3xxxxxxxxxxxxxx (15 numbers)
            if ((Regex.IsMatch(cardNumberToCheck, "^(34|37)")) && (cardNumberToCheck.Length == 15))
            {
                cardType = "AMEX";
            }

            // MC = 5xxxxxxxxxxxxxxx (16 numbers)
            else if ((Regex.IsMatch(cardNumberToCheck, "^(51|52|53|54|55)")) && (cardNumberToCheck.Length == 16))
            {
                cardType = "MC";
            }

            // VISA = 4xxxxxxxxxxxxx or 4xxxxxxxxxxxxxxx (13 or 16)
            else if ((Regex.IsMatch(cardNumberToCheck, "^(4)")) && ((cardNumberToCheck.Length == 13) || (cardNumberToCheck.Length == 16)))
            {
                cardType = "VISA";
            }

            // DINERS = 300-305xxxxxxxxxxx or 36xxxxxxxxxxxx or 38xxxxxxxxxxxx (14 numbers)
            else if ((Regex.IsMatch(cardNumberToCheck, "^(300|301|302|303|304|305|36|38)")) && (cardNumberToCheck.Length == 14))
            {
                cardType = "DNRS";
            }

            // DISC = 6011xxxxxxxxxxxx (16 numbers)
            else if ((Regex.IsMatch(cardNumberToCheck, "^(6011)")) && (cardNumberToCheck.Length == 16))
            {
                cardType = "DISC";
            }

            // JCB = 3xxxxxxxxxxxxxxx (16 numbers)
            else if ((Regex.IsMatch(cardNumberToCheck, "^(3)")) && (cardNumberToCheck.Length == 16))
            {
                cardType = "JCB";
            }

            // JCB = 2131|1800 (15 digits)
            else if ((Regex.IsMatch(cardNumberToCheck, "^(2131|1800)")) && (cardNumberToCheck.Length == 15))
            {
                cardType = "JCB";
            }

            // Carte Blanche = 300-305xxxxxxxxxxx or 36xxxxxxxxxxxx or 38xxxxxxxxxxxx (14 numbers)
            else if ((Regex.IsMatch(cardNumberToCheck, "^(300|301|302|303|304|305|36|38)")) && (cardNumberToCheck.Length == 14))
            {
                cardType = "CART";
            }

            // SOLO = 6334 or 6767(1619/20/21/22) (16, 18 or 19 digits)
            else if ((Regex.IsMatch(cardNumberToCheck, "^(6334|6767)")) && ((cardNumberToCheck.Length == 16) || (cardNumberToCheck.Length == 18) || (cardNumberToCheck.Length == 19)))
            {
                cardType = "SOLO";
            }

            // Switch = 4903, 4905, 4911, 4936, 564182, 633110, 633 or 6759 (16, 18 or 19 digits)
            else if ((Regex.IsMatch(cardNumberToCheck, "^(4903|4905|4911|4936|564182|633110|633|6759)")) && ((cardNumberToCheck.Length == 16) || (cardNumberToCheck.Length == 18) || (cardNumberToCheck.Length == 19)))
            {
                cardType = "SWTC";
            }

            // Maestro International/UK = 5020 or 6 (16, 18 numbers)
            else if ((Regex.IsMatch(cardNumberToCheck, "^(5020|6)")) && ((cardNumberToCheck.Length == 16) || (cardNumberToCheck.Length == 18)))
            {
                cardType = "MAES";
            }

            return (cardType);
        }

        /// <summary>
        /// Requires exactly four digits; null input makes Regex.IsMatch throw
        /// ArgumentNullException.
        /// </summary>
        public static bool LockerPIN(String s)
        {
            return Regex.IsMatch(s, @"^[0-9]{4}$");
        }

        public static bool EmailAddress(String s)
        {
            return Regex.IsMatch(s, @"^(?=[a-zA-Z0-9][a-zA-Z0-9@._%+-]{5,253}$)[a-zA-Z0-9._%+-]{1,64}@(?:(?=[a-zA-Z0-9-]{1,63}\.)[a-zA-Z0-9]+(?:-[a-zA-Z0-9]+)*\.){1,8}[a-zA-Z]{2,63}$");
        }

        /// <summary>
        /// Requires 6–20 characters, including at least one digit, one lowercase and one uppercase
        /// ASCII letter.
        /// </summary>
        public static bool Password(String s)
        {
            return Regex.IsMatch(s, @"^(?=.*\d)(?=.*[a-z])(?=.*[A-Z]).{6,20}$");
        }


        /// <summary>
        /// Checks length alone, 6–30 characters against Password's 20. Together with the three
        /// checks below, it splits Password's rules into separate tests.
        /// </summary>
        public static bool PasswordWithRequiredLength(string s)
        {
            return Regex.IsMatch(s, @"^.{6,30}$");
        }

        /// <summary>
        /// These class checks are unanchored, so one matching character anywhere is enough.
        /// </summary>
        public static bool PasswordWithUppercaseLetter(string s)
        {
            return Regex.IsMatch(s, @"[A-Z]");
        }

        public static bool PasswordWithLowercaseLetter(string s)
        {
            return Regex.IsMatch(s, @"[a-z]");
        }

        public static bool PasswordWithNumericDigit(string s)
        {
            return Regex.IsMatch(s, @"[0-9]");
        }


        /// <summary>
        /// All non-digits are removed first, so "(555) 123-4567" passes while "+1 555 123 4567" has
        /// eleven digits and fails.
        /// </summary>
        public static bool Phone10(String s)
        {
            return Regex.IsMatch(Regex.Replace(s, @"[^\d]", ""), @"^[\d]{10}$");

        }
    }



}
