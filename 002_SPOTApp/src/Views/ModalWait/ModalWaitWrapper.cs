/*
 * Wraps the wait overlay in IDisposable: InitAsync pushes a ModalWaitPage without animation, and
 * Dispose pops the topmost popup without animation, so a using block can bracket work with the
 * overlay.
 */
using System;
using System.Drawing;
using System.Threading.Tasks;
using Rg.Plugins.Popup.Pages;
using Rg.Plugins.Popup.Services;
using Color = Xamarin.Forms.Color;

namespace SPOT.App.Views.ModalWait
{
    public class ModalWaitWrapper : IDisposable
    {
        private ModalWaitPage popup;
        private bool disposedValue;

        public async Task InitAsync(string labelText,System.Drawing.Color labelColor, bool disableIndicator = false)
        {
            popup = new ModalWaitPage(labelText, labelColor, disableIndicator);
            await PopupNavigation.Instance.PushAsync(popup, false);
        }

        /// <summary>
        /// Because this is async void, Dispose returns before the pop finishes and any pop failure
        /// is swallowed; disposedValue makes repeat calls do nothing, and if InitAsync was never
        /// called nothing is popped.
        /// </summary>
        protected virtual async void Dispose(bool disposing)
        {
            if (!disposedValue)
            {
                if (disposing)
                {
                    // dispose managed state (managed objects).

                    if (popup != null)
                    {
                        try
                        {
                            await PopupNavigation.Instance.PopAsync(false);
                        }
                        catch (Exception)
                        {
                        }
                    }
                }
                disposedValue = true;
            }
        }

        public void Dispose()
        {
            Dispose(true);
        }

    }
}
