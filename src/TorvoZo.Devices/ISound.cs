/*
 * Plays a beep, a jingle, one tone, or a sequence of sound entries.
 */
namespace TorvoZo.Devices
{
    public interface ISound
    {
        void Beep();
        void Jingle();
        void Sound(int frequency, int duration);

        void Sound(SoundEntryCollection sounds);
    }
}
