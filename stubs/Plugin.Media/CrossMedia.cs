// Stand-in for Plugin.Media (Xam.Plugin.Media, not served here): takes photos with the device's camera.
// There is no camera here: whoever plays the device sets Camera, which gives the picture it takes.
using System;
using System.IO;
using System.Threading.Tasks;
using Plugin.Media.Abstractions;

namespace Plugin.Media
{
    public static class CrossMedia
    {
        public static IMedia Current { get; } = new MediaImplementation();
    }

    public class MediaImplementation : IMedia
    {
        /// <summary>The device's camera; null when it has none. It returns the picture taken, or null when the user cancels.</summary>
        public static Func<Stream> Camera { get; set; }

        public bool IsCameraAvailable => Camera != null;

        public bool IsTakePhotoSupported => Camera != null;

        public async Task<MediaFile> TakePhotoAsync(StoreCameraMediaOptions options)
        {
            if (!IsCameraAvailable)
                throw new NotSupportedException("No camera exists.");
            using (var picture = Camera())
            {
                if (picture == null)
                    return null;
                var path = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") + "_" + (options?.Name ?? "photo.jpg"));
                using (var file = File.Create(path))
                    await picture.CopyToAsync(file);
                return new MediaFile(path);
            }
        }
    }
}

namespace Plugin.Media.Abstractions
{
    public interface IMedia
    {
        bool IsCameraAvailable { get; }
        bool IsTakePhotoSupported { get; }
        Task<MediaFile> TakePhotoAsync(StoreCameraMediaOptions options);
    }

    public enum PhotoSize { Medium, Full }

    public class StoreCameraMediaOptions
    {
        public string Name { get; set; }
        public PhotoSize PhotoSize { get; set; } = PhotoSize.Full;
        public int CompressionQuality { get; set; } = 100;
    }

    public class MediaFile : IDisposable
    {
        public MediaFile(string path)
        {
            Path = path;
        }

        public string Path { get; }

        public Stream GetStream() => File.OpenRead(Path);

        public void Dispose() { }
    }
}
