/*
 * Lets a user photograph an item, preview it, add comments and upload the image against an item
 * tracking ID. The constructor wires both buttons and opens the camera straight away. Each capture
 * replaces the in-memory copy of the photo and deletes the camera's file. Submit asks for
 * confirmation, then sends the image as Base64 with the current user ID and local time. A
 * confirmed save clears the page and runs the completion callback. The memory stream is shared by
 * capture, preview and submit, so it stays open until a successful submit disposes it.
 */
using Plugin.Media;
using Plugin.Media.Abstractions;
using SPOT.App.Core;
using System;
using System.Collections.Generic;
using System.IO;
using System.Runtime.CompilerServices;
using System.Threading.Tasks;
using Xamarin.Essentials;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace SPOT.App.Views.HSL
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class HSLImageCapturePage : ContentPage
    {
        readonly MasterDetailPage MasterPage;
        readonly HSLScanPage ParentPage;
        readonly Guid ItemTrackingID;
        /// <summary>
        /// Holds the latest photo bytes; null until a capture succeeds and null again after a
        /// successful submit.
        /// </summary>
        MemoryStream CurrentImageStream;
        readonly Action OnComplete;

        public HSLImageCapturePage(MasterDetailPage masterPage, HSLScanPage parentPage, Guid itemTrackingID, Action onComplete)
        {
            InitializeComponent();

            Title = "Take Photo";

            OnComplete = onComplete;
            MasterPage = masterPage;
            ParentPage = parentPage;

            ItemTrackingID = itemTrackingID;

            CaptureImageButton.Clicked += async (s,e) => await CapturePhoto();
            SubmitImageButton.Clicked += async (s, e) => await SubmitPhoto();
            // Opens the camera as soon as the page is built, so the user starts on the camera
            // rather than an empty page.
            CapturePhoto();
        }

        async Task CapturePhoto()
        {
            if (!CrossMedia.Current.IsCameraAvailable || !CrossMedia.Current.IsTakePhotoSupported)
            {
                await SPOTApp.DisplayMessageCloseNoAction("No Camera", "No camera is available on this device", false);
                return;
            }

            var Photo = await CrossMedia.Current.TakePhotoAsync(new StoreCameraMediaOptions
            {
                Name = "hslcapture.png",
                PhotoSize = PhotoSize.Medium,
                CompressionQuality = 80
            });

            // Null when the user backs out of the camera; the earlier photo and stream are then
            // kept unchanged.
            if (Photo == null)
                return;

            var Path = Photo.Path;

            // The photo is copied into memory so its file can be deleted; Position is reset so the
            // preview reads from the first byte.
            CurrentImageStream = new MemoryStream();
            Photo.GetStream().CopyTo(CurrentImageStream);
            Photo.Dispose();
            CurrentImageStream.Position = 0;
            // The preview reads the stream held in the field, so that stream must not be disposed
            // while it is shown.
            HSLImage.Source = ImageSource.FromStream(() => CurrentImageStream);

            try
            {
                // A failed delete is ignored because the photo is already held in memory.
                File.Delete(Path);
            } catch (Exception) { }
        }

        async Task SubmitPhoto()
        {
            if (HSLImage.Source == null || CurrentImageStream == null)
            {
                await SPOTApp.DisplayMessageCloseNoAction("No Photo", "Please take a photo and add comments to submit", false);
                return;
            }

            // The popup buttons complete this source, turning the choice into an awaitable result:
            // Submit gives false, Cancel gives true.
            TaskCompletionSource<bool> isCancel = new TaskCompletionSource<bool>();

            await SPOTApp.DisplayMessageAsync("Confirm", "Submit this photo?", new PopupAction[]
                {
                    new PopupAction("Submit", () => isCancel.SetResult(false)),
                    new PopupAction("Cancel", () => isCancel.SetResult(true))
                }, false);

            if (await isCancel.Task)
                return;

            // ToArray copies the whole buffer whatever Position is, so preview reads do not
            // shorten the upload.
            var ImageBase = System.Convert.ToBase64String(CurrentImageStream.ToArray());

            APITResult<Core.APITChannel.SaveHSLImageResult> Response = await SPOTApp.APIT.SaveHSLImage(ItemTrackingID, SPOTApp.CurrentUserInfo.UserID, DateTime.Now, ImageBase, ImageComments.Text);

            if (Response.Failed)
            {
                // A cancelled request ends quietly with no sound or message.
                if (!Response.Cancelled)
                {
                    SPOTApp.PlaySound(Sounds.Bad);
                    await SPOTApp.DisplayMessageCloseNoAction("HSL Image Error", $"The image could not be saved\r\n\r\n{Response.Message}", false);
                }
            } 
            else if (Response.ReturnObject == null || Response.ResultObject.InstanceID == Guid.Empty)
                await SPOTApp.DisplayMessageCloseNoAction("HSL Image Error", "The image was not saved. Please retry.", false);
            else
            {
                SPOTApp.PlaySound(Sounds.Success);
                // Clears the page so a further submit needs a new photo.
                ImageComments.Text = string.Empty;
                HSLImage.Source = null;
                CurrentImageStream?.Dispose();
                CurrentImageStream = null;
                OnComplete?.Invoke();
            }
        }
    }
}
