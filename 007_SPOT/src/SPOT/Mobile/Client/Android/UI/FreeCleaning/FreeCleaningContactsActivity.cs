/*
 * Lets the user pick a referral target from the device address book. OnCreate reads every contact
 * data row, merges name and email rows into one ContactItem per contact id, drops contacts without
 * a display name, and lists the rest sorted by display name. Tapping an entry maps the shown name
 * back to its ContactItem and opens FreeCleaningReferralActivity with that contact's names and
 * email, forwarding the serialized customer it received under "client".
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Android.App;

using Android.Content;
using Android.Database;
using Android.OS;
using Android.Provider;
using Android.Widget;

using Java.Lang;
using SPOT.Mobile.Client.Android.Code;

using Object = Java.Lang.Object;
using String = System.String;

namespace SPOT.Mobile.Client.Android.UI.FreeCleaning
{
    /// <summary>
    /// Holds the GetOrCreate helper used to merge contact rows that arrive separately for the same
    /// contact id.
    /// </summary>
    public static class DictionaryExtension
    {
        /// <summary>
        /// returns the value for the given key or creates a new item if the key doesn't exists.
        /// </summary>
        /// <typeparam name="TKey">the key of the dictionary</typeparam>
        /// <typeparam name="TValue">the value of the dictionary</typeparam>
        /// <param name="dict">the dictionary instance</param>
        /// <param name="key">the key of the dictionary</param>
        /// <returns>the value for the given key or a new created item</returns>
        public static TValue GetOrCreate<TKey, TValue>(this IDictionary<TKey, TValue> dict, TKey key) where TValue : new()
        {
            // On a miss the new instance is added before it is returned, so changes the caller
            // makes show up in the dictionary; e.g. the name row of contact 7 creates the entry
            // and a later email row for 7 fills the same object.
            if (!dict.TryGetValue(key, out TValue result))
            {
                result = new TValue();
                dict.Add(key, result);
            }
            return result;
        }
    }

    //     http://stackoverflow.com/questions/17646975/android-get-contact-phone-number

    [Activity(Label = "FreeCleaningContactsActivity")]
    public class FreeCleaningContactsActivity : ListActivity
    {
        /// <summary>
        /// Keyed by contact id; one entry collects the fields from all rows of that contact,
        /// whatever order the rows arrive in.
        /// </summary>
        readonly Dictionary<long, ContactItem> Contacts = new Dictionary<long, ContactItem>();

        private class ContactItem
        {
            public long ID { get; set; }

            public string FirstName { get; set; }

            public string LastName { get; set; }

            public string DisplayName { get; set; }
            public string EmailAddress { get; set; }
        }

        protected override void OnCreate(Bundle savedInstanceState)
        {
            base.OnCreate(savedInstanceState);
            var serializedCustomer = Intent.GetStringExtra("client");

            // With null selection, arguments and sort order, every row of the contacts data table
            // is returned, with only these columns; rows of all kinds come back and are told apart
            // by Mimetype below.
            var loader = new CursorLoader(this, ContactsContract.Data.ContentUri, new[]
                {
                    ContactsContract.Data.InterfaceConsts.Mimetype,
                    ContactsContract.Data.InterfaceConsts.ContactId,
                    ContactsContract.Data.InterfaceConsts.Data1,
                    ContactsContract.Data.InterfaceConsts.Data2,
                    ContactsContract.Data.InterfaceConsts.Data3,
                    ContactsContract.Data.InterfaceConsts.Data4,
                    ContactsContract.Data.InterfaceConsts.Data5,
                    ContactsContract.Data.InterfaceConsts.IsPrimary
                }, null, null,
                null);
            var cur = (ICursor)loader.LoadInBackground();
            while (cur.MoveToNext())
            {
                var mime = cur.GetString(cur.GetColumnIndexOrThrow(ContactsContract.Data.InterfaceConsts.Mimetype));
                switch (mime)
                {
                    case "vnd.android.cursor.item/email_v2":
                        long emailId = cur.GetLong(cur.GetColumnIndexOrThrow(ContactsContract.Data.InterfaceConsts.ContactId));
                        var emailItem = Contacts.GetOrCreate(emailId);
                        emailItem.ID = emailId;

                        // A contact's first email row is kept, and a later row replaces it only
                        // when marked primary; e.g. rows A (not primary), B (primary), C (not
                        // primary) leave B.
                        if (!string.IsNullOrEmpty(emailItem.EmailAddress) && cur.GetInt(cur.GetColumnIndexOrThrow(ContactsContract.Data.InterfaceConsts.IsPrimary)) != 1)  break;

                        emailItem.EmailAddress = cur.GetString(cur.GetColumnIndexOrThrow(ContactsContract.Data.InterfaceConsts.Data1));
                        break;
                    // Structured name rows: Data1 is the display name, Data2 the given name and
                    // Data3 the family name. A contact with no name row keeps a null DisplayName
                    // and is filtered out below.
                    case "vnd.android.cursor.item/name":
                        long contactId = cur.GetLong(cur.GetColumnIndexOrThrow(ContactsContract.Data.InterfaceConsts.ContactId));

                        var item = Contacts.GetOrCreate(contactId);
                        item.ID = contactId;
                        item.FirstName = cur.GetString(cur.GetColumnIndexOrThrow(ContactsContract.Data.InterfaceConsts.Data2));
                        item.LastName = cur.GetString(cur.GetColumnIndexOrThrow(ContactsContract.Data.InterfaceConsts.Data3));
                        item.DisplayName = cur.GetString(cur.GetColumnIndexOrThrow(ContactsContract.Data.InterfaceConsts.Data1));
                        break;
                }
            }

            // filter contact without given name
            ContactItem[] sortedContacts = Contacts.Values
                .Where(x => !String.IsNullOrEmpty(x.DisplayName))
                .OrderBy(x => x.DisplayName).ToArray();

            // The adapter holds only display names, in the same order as sortedContacts, which the
            // click handler relies on to find the contact again.
            var adapter = new ArrayAdapter<string>(this,
                Resource.Layout.AddressBookItemLayout, sortedContacts.Select(x => x.DisplayName ?? "").ToArray());
            ListAdapter = adapter;

            ListView.TextFilterEnabled = true;
            ListView.ItemClick += (sender, args) =>
            {
                var intent = new Intent(this, typeof(FreeCleaningReferralActivity));
                intent.PutExtra("client", serializedCustomer);
                // Several contacts can share a display name, so the handler counts equal names
                // before the tapped position and takes that match; e.g. with [Ann, Ann, Bob],
                // tapping position 1 gives occurrence 1 and so the second Ann.
                var name = adapter.GetItem(args.Position);
                int occurrence = 0;
                for (int i = 0; i < args.Position; i++)
                    if (adapter.GetItem(i) == name) occurrence++;
                var contact = sortedContacts.Where(x => (x.DisplayName ?? "") == name).ElementAt(occurrence);
                intent.PutExtra("contactFirstName", contact.FirstName);
                intent.PutExtra("contactLastName", contact.LastName);
                intent.PutExtra("contactEmailAddress", contact.EmailAddress);
                this.StartActivity(intent);
            };
        }
    }
}
