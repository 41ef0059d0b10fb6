// Stand-in for card.io's Android scanner as Xamarin binds it (Card.IO.CardIOActivity and Card.IO.CreditCard). Started for a
// result, the card reader waits for the person at the device to hand it a card (number and expiry) or cancel, then returns
// the card as its scan result, or Canceled.
using System;
using System.Linq;
using Android.App;
using Android.Content;
using Android.OS;

namespace Card.IO
{
    [Activity(Label = "card.io")]
    public class CardIOActivity : Activity
    {
        public const string ExtraRequireExpiry = "io.card.payment.requireExpiry";
        public const string ExtraUseCardioLogo = "io.card.payment.useCardIOLogo";
        public const string ExtraScanResult = "io.card.payment.scanResult";

        protected override void OnCreate(Bundle savedInstanceState)
        {
            base.OnCreate(savedInstanceState);
            AndroidDevice.Device.Ask("card", "Card reader (card NUMBER MM/YY | card cancel)", answer =>
            {
                if (IsFinishing)
                {
                    return;
                }
                if (answer != null)
                {
                    SetResult(Result.Ok, new Intent().PutExtra(ExtraScanResult, CreditCard.Read(answer)));
                }
                Finish();
            });
        }

        protected override void OnDestroy()
        {
            base.OnDestroy();
            AndroidDevice.Device.Current?.CancelRequests("card");
        }
    }

    public class CreditCard : Java.Lang.Object, IParcelable
    {
        CreditCard(string cardNumber, int expiryMonth, int expiryYear)
        {
            CardNumber = cardNumber;
            ExpiryMonth = expiryMonth;
            ExpiryYear = expiryYear;
        }

        public string CardNumber { get; }
        public int ExpiryMonth { get; }
        public int ExpiryYear { get; }

        // The reader asks for no postal code.
        public string PostalCode => null;

        // A real month that has not passed and is at most 15 years ahead.
        public bool IsExpiryValid
        {
            get
            {
                var now = DateTime.Now;
                return ExpiryMonth >= 1 && ExpiryMonth <= 12
                    && ExpiryYear * 12 + ExpiryMonth >= now.Year * 12 + now.Month && ExpiryYear <= now.Year + 15;
            }
        }

        // "NUMBER MM/YY": the digits of the number, and the expiry (month 0 and year 0 when there is none).
        internal static CreditCard Read(string answer)
        {
            var words = answer.Split(' ', StringSplitOptions.RemoveEmptyEntries);
            var expiry = words.LastOrDefault(w => w.Contains('/'))?.Split('/');
            int.TryParse(expiry?[0], out var month);
            int.TryParse(expiry?.ElementAtOrDefault(1), out var year);
            var number = string.Concat(words.Where(w => !w.Contains('/')).SelectMany(w => w.Where(char.IsDigit)));
            return new CreditCard(number, month, year > 0 && year < 100 ? 2000 + year : year);
        }
    }
}
