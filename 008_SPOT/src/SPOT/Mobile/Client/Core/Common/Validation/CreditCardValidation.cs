/*
 * Classifies a card number string into a card brand. ValidateCreditCardNumber strips separator
 * characters, checks the stripped length and that only the digits '0' to '9' remain, and runs the
 * Luhn checksum in CardCheckSum. It then scans the static card_types table using the first six
 * digits and the length. The first row whose prefix range and length range both fit gives a
 * CC_TYPE, whose integer value indexes card_names to pick the returned short and long name pair.
 * Any failed step returns card_names[0], the INVALID pair. The lookup relies on the row order in
 * card_types and on CC_TYPE values matching positions in card_names.
 */
using System;
using System.Linq;

namespace SPOT.Mobile.Client.Core.Common.Validation
{
    /// <summary>
    /// Class to assist in credit card validation.
    /// </summary>
    public class CreditCardValidation
    {
        /// <summary>
        /// Do some simple checking to make sure the number is even possible.
        /// </summary>
        /// <param name="cardNumber">The credit card number to validate (string).</param>
        private static Int32 CardCheckSum(string cardNumber)
        {
            // The string reaching here has already been stripped and checked by
            // ValidateCreditCardNumber to hold only '0' to '9', so every character maps to one
            // digit below.
            var len = cardNumber.Length;
            // nos counts the characters visited from the left. sum gains at most 9 per digit, so
            // it stays far inside Int32 for the 11 to 23 digits the caller accepts.
            Int32 nos = 0, sum = 0;
            // After this, len is 0 for an even length and 1 for an odd one. The loop walks from
            // the left, so this parity decides which left-side indexes line up with every second
            // digit counted from the right.
            len &= 1; //Get the remainder of the length
            // Each character is visited once from the left. No reversal of the string is needed
            // because the parity held in len realigns the doubling pattern.
            foreach (var digit in cardNumber)
            {
                // Subtracting 48, the character code of '0', turns the character into its numeric
                // value, e.g. '7' becomes 7.
                int d = digit - 48;
                // A position is doubled when its index parity equals the length parity. For 16
                // digits, indexes 0, 2 ... 14 are doubled and the last index 15 is not. For 15
                // digits, indexes 1, 3 ... 13 are doubled and the last index 14 is not. Either way
                // the rightmost digit is never doubled.
                if (((nos & 1) ^ len) == 0) //Double every second digit counted from the right
                {
                    d *= 2;
                    // A doubled value of 10 to 18 is reduced to the sum of its two digits by
                    // subtracting 9, e.g. 7 doubles to 14, and 14 - 9 = 5 = 1 + 4.
                    if (d > 9) 
                        d -= 9;
                }
                // Each added value is 0 to 9, whether the digit was doubled or not.
                sum += d;
                // nos advances for every character, so the alternation stays tied to the character
                // index.
                nos++;
            }
            // Returns 0 only when the total is a multiple of 10, which is the pass condition the
            // caller tests. Worked example for 4111111111111111: the doubled digits give 8 + 7 * 2
            // = 22, the undoubled ones give 8, and 30 % 10 = 0.
            return sum % 10;
        }

        /// <summary>
        /// Validate the entered credit card number and get the card type.
        /// </summary>
        /// <param name="cardNumber">The credit card number to validate (string). </param>
        /// <returns>The short name of the card and the long (friendly) name of the card; i.e.:
        ///
        /// ShortName = MC
        /// LongName = MasterCard
        /// </returns>
        public static CreditCardValidation.CreditCardInformation ValidateCreditCardNumber(string cardNumber)
        {
            // An empty string skips every check and falls through to the INVALID pair at the end.
            // A null argument throws a NullReferenceException here on the Length access.
            if (cardNumber.Length > 0)
            {
                //Take out the dashes, spaces, forwardslashes, periods, and asterisks
                var cardnumber1 = cardNumber.Replace("-", "").Replace(" ", "").Replace("/", "").Replace(".", "").Replace("*", "");

                // Length is measured after stripping, so input such as 4111-1111 1111/1111 counts
                // as 16 digits. Only the five listed separators are removed. Any other character,
                // such as a tab, stays in and makes the digit check below fail.
                var length = cardnumber1.Length;

                //Make sure the card is more than 10 digits long and less than 24 characters long
                if (length > 10 && length < 24)
                {
                    // found becomes true at the first character outside '0' to '9'. Through the
                    // short-circuit && below, this check runs before CardCheckSum and before the
                    // six-digit conversion, and both of those assume plain digits.
                    var found = false;
                    // Stopping at the first bad character is enough, since a single one rejects
                    // the number.
                    foreach (var alpha in cardnumber1)
                    {
                        // The comparison uses the character codes of '0' and '9'. Letters, other
                        // symbols and non-ASCII digit characters are all rejected.
                        if (alpha < '0' || alpha > '9') //Make sure there aren't any strings in the field
                        {
                            found = true;
                            break;
                        }
                    }

                    //Check the card number and find its type
                    if (!found && CardCheckSum(cardnumber1) == 0)
                    {
                        // a indexes card_types. The scan is linear and the first match wins, so
                        // the order of rows decides which type is returned when ranges overlap.
                        var a = 0;
                        // The first six digits form the prefix that is compared with each row's
                        // begin and end. The length check guarantees at least 11 characters, and
                        // the digit check guarantees the conversion succeeds. Leading zeros drop
                        // out, e.g. a prefix of 012345 becomes 12345.
                        var t = Convert.ToInt32(cardnumber1.Substring(0, 6));
                        // The final row, with length1 of 0, stops the scan. Any new row must keep
                        // length1 above 0 and sit before that row, or the scan ends early.
                        while (CreditCardTypes.card_types[a].length1 > 0)
                        {
                            // Both ranges are inclusive. For 4111111111111111, t is 411111 and the
                            // length is 16. The 13-digit Visa row covers 411111 but fails on
                            // length, so the 16-digit Visa row is the first full match. Likewise,
                            // a 16-digit number starting 601100 hits the earlier Discover row
                            // before the broad 600000 to 699999 Maestro row near the end.
                            if (t >= CreditCardTypes.card_types[a].begin && t <= CreditCardTypes.card_types[a].end && length >= CreditCardTypes.card_types[a].length1
                                && length <= CreditCardTypes.card_types[a].length2)
                            {
                                // The CC_TYPE value is used directly as an index into card_names.
                                // The returned object is the shared static instance, so changing
                                // its ShortName or LongName through the public setters changes
                                // what every later call returns.
                                return CreditCardTypes.card_names[(int)CreditCardTypes.card_types[a].cctype];
                            }
                            a++;
                        }
                    }
                }
            }
            // Reached for every rejected input: empty, a stripped length outside 11 to 23, a
            // non-digit character, a nonzero checksum, or no matching row. Failure is reported
            // through the INVALID pair rather than by an exception.
            return CreditCardTypes.card_names[0];
        }

        /// <summary>
        /// Credit card information to be returned.
        /// </summary>
        public class CreditCardInformation
        {
            /// <summary>
            /// Get and Set the short name of the credit card.
            /// </summary>
            public string ShortName { get; set; }

            /// <summary>
            /// Get and Set the long name of the credit card.
            /// </summary>
            public string LongName { get; set; }

            /// <summary>
            /// Constructor for the CreditCardInformation object.
            /// </summary>
            /// <param name="shortName">The short name of the credit card being set.</param>
            /// <param name="longName">The long name of the credit card being set.</param>
            public CreditCardInformation(string shortName, string longName)
            {
                // The instances built in card_names are handed back as they are by
                // ValidateCreditCardNumber, so the values stored here are shared across all
                // validations.
                ShortName = shortName;
                LongName = longName;
            }
        }

        /// <summary>
        /// Private class to hold the credit card types.
        /// </summary>
        private class CreditCardTypes
        {
            /// <summary>
            /// Card types class to hold the begin and end points of the credit card beginnings.
            /// </summary>
            public class card_type_ranges
            {
                /// <summary>
                /// The starting point of the credit card numbers.
                /// </summary>
                public long begin { get; set; }

                /// <summary>
                /// The ending point of the credit card numbers.
                /// </summary>
                public long end { get; set; }

                /// <summary>
                /// Length 1 and 2 are the ranges of the number of possible digits that make up a credit card.
                /// </summary>
                public int length1 { get; set; }

                /// <summary>
                /// Length 1 and 2 are the ranges of the number of possible digits that make up a credit card.
                /// </summary>
                public int length2 { get; set; }

                /// <summary>
                /// The CC type and the enumerated value pair.
                /// </summary>
                public CreditCardTypes.CC_TYPE cctype { get; set; }

                /// <summary>
                /// Card types ranges constructor.
                /// </summary>
                /// <param name="b">Begin range of credit card beginning number, i.e., begin(480000L)</param>
                /// <param name="e">End ranges of credit card beginning number, i.e., end(489999L).</param>
                /// <param name="l1">Length1 range of credit card number, i.e., length1(13).</param>
                /// <param name="l2">Length2 range of credit card number, i.e., length2(16).</param>
                /// <param name="cct">CC Type of credit card, i.e., cct(CC_TYPE_VISA).</param>
                public card_type_ranges(long b, long e, int l1, int l2, CreditCardTypes.CC_TYPE cct)
                {
                    // begin and end are inclusive bounds on the six-digit prefix, and length1 and
                    // length2 are inclusive bounds on the stripped digit count.
                    // ValidateCreditCardNumber treats a row with length1 of 0 as the end of the
                    // table.
                    begin = b;
                    end = e;
                    length1 = l1;
                    length2 = l2;
                    cctype = cct;
                }
            }

            /// <summary>
            /// Card type information arrays are an array of beginning card number, ending card number, minimum card length, maximum card length, and type of credit card.
            /// </summary>
            public static CreditCardValidation.CreditCardTypes.card_type_ranges[] card_types = new CreditCardValidation.CreditCardTypes.card_type_ranges[]
            {
                new CreditCardValidation.CreditCardTypes.card_type_ranges(340000L, 349999L, 15, 15, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_AMEX),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(370000L, 379999L, 15, 15, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_AMEX),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(601100L, 601199L, 16, 16, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_DISC),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(622126L, 622925L, 16, 16, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_DISC),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(644000L, 649999L, 16, 16, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_DISC),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(650000L, 659999L, 16, 16, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_DISC),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(360000L, 369999L, 14, 14, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_DISC),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(510000L, 559999L, 16, 16, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_MC),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(300001L, 305999L, 14, 14, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_DINERS),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(308125L, 308125L, 14, 14, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_DINERS),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(336030L, 336199L, 14, 14, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_DINERS),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(360000L, 369999L, 14, 14, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_DINERS),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(380000L, 389999L, 14, 14, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_DINERS),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(180000L, 180099L, 15, 15, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_JCB),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(213100L, 213199L, 15, 15, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_JCB),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(308800L, 308899L, 16, 16, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_JCB),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(309600L, 309699L, 16, 16, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_JCB),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(311200L, 311299L, 16, 16, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_JCB),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(315800L, 315899L, 16, 16, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_JCB),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(333700L, 333799L, 16, 16, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_JCB),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(352800L, 358999L, 16, 16, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_JCB),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(300000L, 300000L, 13, 19, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_MAESTRO),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(311079L, 311079L, 13, 19, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_MAESTRO),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(367000L, 367000L, 13, 19, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_MAESTRO),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(491101L, 491102L, 16, 16, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_MAESTRO),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(491174L, 491182L, 18, 18, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_MAESTRO),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(490302L, 490309L, 18, 18, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_MAESTRO),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(490335L, 490339L, 18, 18, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_MAESTRO),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(493600L, 493699L, 19, 19, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_MAESTRO),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(490340L, 490340L, 18, 18, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_SWITCH),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(633110L, 633110L, 16, 16, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_SWITCH),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(500000L, 509999L, 13, 19, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_MAESTRO),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(564182L, 564182L, 16, 16, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_MAESTRO),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(560000L, 599999L, 13, 19, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_MAESTRO),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(633300L, 633300L, 16, 16, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_MAESTRO),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(633301L, 633301L, 19, 19, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_MAESTRO),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(633302L, 633349L, 16, 16, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_MAESTRO),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(675900L, 675900L, 16, 16, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_MAESTRO),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(675901L, 675901L, 19, 19, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_MAESTRO),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(675902L, 675904L, 16, 16, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_MAESTRO),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(675905L, 675905L, 19, 19, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_MAESTRO),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(675906L, 675917L, 16, 16, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_MAESTRO),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(675918L, 675918L, 19, 19, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_MAESTRO),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(675919L, 675937L, 16, 16, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_MAESTRO),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(675938L, 675940L, 18, 18, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_MAESTRO),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(675941L, 675949L, 16, 16, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_MAESTRO),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(675950L, 675962L, 19, 19, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_MAESTRO),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(675963L, 675997L, 16, 16, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_MAESTRO),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(675998L, 675998L, 19, 19, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_MAESTRO),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(675999L, 675999L, 16, 16, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_MAESTRO),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(633450L, 633460L, 16, 16, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_SOLO),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(633461L, 633461L, 18, 18, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_SOLO),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(633462L, 633472L, 16, 16, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_SOLO),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(633473L, 633473L, 18, 18, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_SOLO),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(633474L, 633475L, 16, 16, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_SOLO),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(633476L, 633476L, 19, 19, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_SOLO),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(633477L, 633477L, 16, 16, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_SOLO),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(633478L, 633478L, 18, 18, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_SOLO),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(633479L, 633480L, 16, 16, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_SOLO),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(633481L, 633481L, 19, 19, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_SOLO),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(633482L, 633489L, 16, 16, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_SOLO),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(633490L, 633493L, 16, 16, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_SOLO),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(633494L, 633494L, 18, 18, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_SOLO),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(633495L, 633497L, 16, 16, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_SOLO),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(633498L, 633498L, 19, 19, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_SOLO),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(633499L, 633499L, 18, 18, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_SOLO),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(676700L, 676700L, 16, 16, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_SOLO),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(676701L, 676701L, 19, 19, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_SOLO),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(676702L, 676702L, 16, 16, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_SOLO),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(676703L, 676703L, 18, 18, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_SOLO),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(676704L, 676704L, 16, 16, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_SOLO),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(676705L, 676705L, 19, 19, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_SOLO),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(676706L, 676717L, 16, 16, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_SOLO),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(676718L, 676718L, 19, 19, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_SOLO),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(676719L, 676739L, 16, 16, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_SOLO),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(676740L, 676740L, 18, 18, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_SOLO),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(676741L, 676749L, 16, 16, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_SOLO),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(676750L, 676762L, 19, 19, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_SOLO),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(676763L, 676769L, 16, 16, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_SOLO),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(676770L, 676770L, 19, 19, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_SOLO),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(676771L, 676773L, 16, 16, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_SOLO),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(676774L, 676774L, 18, 18, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_SOLO),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(676775L, 676778L, 16, 16, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_SOLO),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(676779L, 676779L, 18, 18, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_SOLO),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(676780L, 676781L, 16, 16, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_SOLO),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(676782L, 676782L, 18, 18, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_SOLO),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(676783L, 676794L, 16, 16, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_SOLO),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(676795L, 676795L, 18, 18, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_SOLO),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(676796L, 676797L, 16, 16, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_SOLO),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(676798L, 676798L, 19, 19, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_SOLO),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(676799L, 676799L, 16, 16, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_SOLO),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(400000L, 499999L, 13, 13, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_VISA),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(400000L, 499999L, 16, 16, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_VISA),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(620000L, 629999L, 16, 16, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_DISC),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(600000L, 699999L, 13, 19, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_MAESTRO),
                new CreditCardValidation.CreditCardTypes.card_type_ranges(0L, 0L, 0, 0, CreditCardValidation.CreditCardTypes.CC_TYPE.CC_TYPE_UNKN)
            };

            /// <summary>
            /// Card names are an array of short name, long name pairs, i.e., ShortName("AMEX"), LongName("American Express").
            /// </summary>
            public static CreditCardValidation.CreditCardInformation[] card_names = new CreditCardValidation.CreditCardInformation[]
            {
                new CreditCardValidation.CreditCardInformation("INVALID", "Invalid"),
                new CreditCardValidation.CreditCardInformation("VISA", "Visa"),
                new CreditCardValidation.CreditCardInformation("MC", "Mastercard"),
                new CreditCardValidation.CreditCardInformation("AMEX", "American Express"),
                new CreditCardValidation.CreditCardInformation("DISC", "Discover"),
                new CreditCardValidation.CreditCardInformation("DNRS", "Diners Club"),
                new CreditCardValidation.CreditCardInformation("JCB", "JCB"),
                new CreditCardValidation.CreditCardInformation("CART", "Carte Blanche"),
                new CreditCardValidation.CreditCardInformation("SOLO", "Solo"),
                new CreditCardValidation.CreditCardInformation("SWTC", "Switch"),
                new CreditCardValidation.CreditCardInformation("MAES", "Maestro")
            };

            /// <summary>
            /// Enumeration of credit card types.
            /// </summary>
            public enum CC_TYPE
            {
                /// <summary>
                /// Each numeric value is the position of its name pair in card_names, e.g.
                /// CC_TYPE_AMEX 3 selects AMEX and American Express. Inserting or renumbering a
                /// member needs the same change in card_names. CC_TYPE_UNKN 0 maps to the INVALID
                /// pair and is the type of the row that ends the table.
                /// </summary>
                CC_TYPE_UNKN = 0,
                CC_TYPE_VISA = 1,
                CC_TYPE_MC = 2,
                CC_TYPE_AMEX = 3,
                CC_TYPE_DISC = 4,
                CC_TYPE_DINERS = 5,
                CC_TYPE_JCB = 6,
                CC_TYPE_CART = 7,
                CC_TYPE_SOLO = 8,
                CC_TYPE_SWITCH = 9,
                /// <summary>
                /// The highest value, 10, is the last index of the eleven entries in card_names. A
                /// larger value used by a table row would make the name lookup throw
                /// IndexOutOfRangeException.
                /// </summary>
                CC_TYPE_MAESTRO = 10,
            };
        }
    }
}
