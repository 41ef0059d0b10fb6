// Stand-in for Plugin.SimpleAudioPlayer (not served): loads a sound into memory; this machine has no speaker to play it on.
using System.IO;

namespace Plugin.SimpleAudioPlayer
{
    public static class CrossSimpleAudioPlayer
    {
        public static SimpleAudioPlayerImplementation Current { get; } = new SimpleAudioPlayerImplementation();
    }

    public class SimpleAudioPlayerImplementation
    {
        byte[] loaded;

        public bool Load(Stream audioStream)
        {
            if (audioStream == null)
                return false;
            using (var copy = new MemoryStream())
            {
                audioStream.CopyTo(copy);
                loaded = copy.ToArray();
            }
            return loaded.Length > 0;
        }

        public void Play()
        {
        }
    }
}
