/// <summary>
/// Computes a 32-bit FNV-1a hash of a string, XORing each whole UTF-16 char into the hash, then
/// multiplying by the FNV prime.
/// </summary>
internal sealed class StringHasher {
    internal static uint ComputeHash(string text) {
        uint hash = default;
        // Null yields 0, while an empty string yields the offset basis 2166136261.
        if (text != null) {
            hash = 2166136261u;
            int index = 0;
            while (index < text.Length) {
                // The uint multiply wraps modulo 2^32 unless the code runs in a checked context.
                hash = (text[index] ^ hash) * 16777619u;
                index += 1;
            }
        }
        return hash;
    }
}
