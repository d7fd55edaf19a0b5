#!/usr/bin/env python3
"""Makes the character tables that PrileZa reads from its Relation folder.

Run once; the tables it writes are kept in the repository:

    apt-get install unicode-data
    python3 make-pinyin-tables.py            (writes beside this script)

Source: Debian's package unicode-data, file
/usr/share/unicode/Unihan_Readings.txt.bz2 (fields kMandarin, kJapaneseKun,
kJapaneseOn).

Written, each UTF-16 LE with a byte-order mark (ClassPinYin.vb and
ClassDa168Tools.vb read them as Encoding.Unicode):

PinyinFull.txt    65536 comma-separated entries; entry n is the Hanyu pinyin of
                  the character with code n: capitalised syllable, u-umlaut as
                  "v", tone as a trailing digit 1-5 (5 = neutral), e.g. "Wo3".
                  GetPinyinFull drops the digit, GetPinyinQuick takes the first
                  letter.
PinyinTwFull.txt  the same entries in zhuyin (bopomofo, the Taiwan reading where
                  Unihan gives one): tone mark after the symbols (tone 1
                  unmarked, neutral tone "˙" also last), e.g. "ㄨㄛˇ".
                  GetPinyinTwQuick takes the first symbol; Tw2PinYin turns the
                  symbols U+3105-U+3129 into letters.
Pinyinjp.txt      65536 characters, no separator; character n is the kana that
                  starts the Japanese reading of character n (kun reading
                  first, else on reading), kana stand for themselves, a space
                  where there is none.
EnabledChar.Txt   the characters the machine can show, one string: printable
                  ASCII, the Big5 symbols (A140-A3BF) and the Big5 common
                  characters (A440-C67E), decoded with code page 950.

All three reading tables give letters and digits (half and full width) as the
upper-case ASCII letter or digit. Chinese readings cover the characters of code
page 950 and GB2312.
"""
import bz2
import os
import sys
import unicodedata

UNIHAN = "/usr/share/unicode/Unihan_Readings.txt.bz2"
OUT = os.path.dirname(os.path.abspath(__file__))

TONE_MARKS = {"\u0304": 1, "\u0301": 2, "\u030c": 3, "\u0300": 4}
ZY_TONES = {1: "", 2: "ˊ", 3: "ˇ", 4: "ˋ", 5: "˙"}
ZY_INITIALS = {"b": "ㄅ", "p": "ㄆ", "m": "ㄇ", "f": "ㄈ", "d": "ㄉ", "t": "ㄊ",
               "n": "ㄋ", "l": "ㄌ", "g": "ㄍ", "k": "ㄎ", "h": "ㄏ", "j": "ㄐ",
               "q": "ㄑ", "x": "ㄒ", "zh": "ㄓ", "ch": "ㄔ", "sh": "ㄕ", "r": "ㄖ",
               "z": "ㄗ", "c": "ㄘ", "s": "ㄙ"}
ZY_RHYMES = {"": "", "a": "ㄚ", "o": "ㄛ", "e": "ㄜ", "ai": "ㄞ", "ei": "ㄟ",
             "ao": "ㄠ", "ou": "ㄡ", "an": "ㄢ", "en": "ㄣ", "ang": "ㄤ",
             "eng": "ㄥ", "er": "ㄦ", "ong": "ㄨㄥ", "n": "ㄣ", "ng": "ㄥ"}
ZY_MEDIALS = {"i": "ㄧ", "u": "ㄨ", "v": "ㄩ"}
ZY_WHOLE = {"m": "ㄇ", "n": "ㄋ", "hm": "ㄏㄇ", "ng": "ㄫ", "hng": "ㄏㄫ",
            "er": "ㄦ", "wong": "ㄨㄥ"}

KANA_ROWS = {"K": "かきくけこ", "G": "がぎぐげご", "S": "さしすせそ", "Z": "ざじずぜぞ",
             "T": "たちつてと", "D": "だぢづでど", "N": "なにぬねの", "H": "はひふへほ",
             "B": "ばびぶべぼ", "P": "ぱぴぷぺぽ", "M": "まみむめも", "Y": "やいゆえよ",
             "R": "らりるれろ", "W": "わゐうゑを", "": "あいうえお"}


def split_tone(reading):
    """'lǜ' -> ('lv', 4); no tone mark -> tone 5."""
    tone = 5
    base = ""
    for ch in unicodedata.normalize("NFD", reading.lower()):
        if ch in TONE_MARKS:
            tone = TONE_MARKS[ch]
        elif ch == "\u0308":
            base = base[:-1] + "v"
        elif not unicodedata.combining(ch):
            base += ch
    return base, tone


def to_pinyin(reading):
    base, tone = split_tone(reading)
    return base.capitalize() + str(tone)


def to_zhuyin(reading):
    syl, tone = split_tone(reading)
    if syl in ZY_WHOLE:
        return ZY_WHOLE[syl] + ZY_TONES[tone]
    # Spelled-out y/w stand for the medials i, u and u-umlaut.
    if syl.startswith("yu"):
        syl = "v" + syl[2:]
    elif syl.startswith("yi"):
        syl = "i" + syl[2:]
    elif syl.startswith("y"):
        syl = "i" + syl[1:]
    elif syl.startswith("wu"):
        syl = "u" + syl[2:]
    elif syl.startswith("w"):
        syl = "u" + syl[1:]
    initial = ""
    for cand in ("zh", "ch", "sh") + tuple("bpmfdtnlgkhjqxrzcs"):
        if syl.startswith(cand):
            initial = cand
            break
    final = syl[len(initial):]
    if initial in ("zh", "ch", "sh", "r", "z", "c", "s") and final == "i":
        final = ""
    if initial in ("j", "q", "x") and final.startswith("u"):
        final = "v" + final[1:]
    if initial:
        final = {"iu": "iou", "ui": "uei", "un": "uen"}.get(final, final)
    head = ZY_INITIALS.get(initial, "")
    if final == "iong":
        body = "ㄩㄥ"
    elif final[:1] in ZY_MEDIALS:
        rest = final[1:]
        body = ZY_MEDIALS[final[0]] + ("ㄝ" if rest == "e" and final[0] in "iv" else ZY_RHYMES[rest])
    else:
        body = ZY_RHYMES[final]
    return head + body + ZY_TONES[tone]


def first_kana(romaji):
    r = romaji.upper()
    for prefix, kana in (("SH", "し"), ("CH", "ち"), ("TS", "つ"), ("J", "じ"), ("F", "ふ")):
        if r.startswith(prefix):
            return kana
    if r[0] in "AIUEO":
        return KANA_ROWS[""]["AIUEO".index(r[0])]
    row, rest = r[0], r[1:]
    if row not in KANA_ROWS or not rest:
        return "ん" if r == "N" else None
    if rest[0] == "Y" and row != "Y":
        return KANA_ROWS[row][1]
    if rest[0] in "AIUEO":
        return KANA_ROWS[row]["AIUEO".index(rest[0])]
    return "ん" if row == "N" else None


def in_code_pages(ch):
    for codec in ("cp950", "gb2312"):
        try:
            ch.encode(codec)
            return True
        except UnicodeEncodeError:
            pass
    return False


def letter_or_digit(code):
    ch = unicodedata.normalize("NFKC", chr(code))
    if len(ch) == 1 and ch.isascii() and ch.isalnum():
        return ch.upper()
    return None


def big5_range(first, last):
    out = []
    for hi in range(first >> 8, (last >> 8) + 1):
        for lo in list(range(0x40, 0x7F)) + list(range(0xA1, 0xFF)):
            if first <= (hi << 8 | lo) <= last:
                try:
                    out.append(bytes([hi, lo]).decode("cp950"))
                except UnicodeDecodeError:
                    pass
    return out


def write_utf16(name, text):
    with open(os.path.join(OUT, name), "wb") as f:
        f.write(b"\xff\xfe" + text.encode("utf-16-le"))


def main():
    fields = {}
    with bz2.open(UNIHAN, "rt", encoding="utf-8") as f:
        for line in f:
            if line.startswith("U+"):
                cp, field, value = line.rstrip("\n").split("\t")
                code = int(cp[2:], 16)
                if code < 0x10000 and field in ("kMandarin", "kJapaneseKun", "kJapaneseOn"):
                    fields.setdefault(code, {})[field] = value.split()

    full = [""] * 65536
    tw = [""] * 65536
    jp = [" "] * 65536
    for code in range(65536):
        plain = letter_or_digit(code)
        if plain:
            full[code] = tw[code] = jp[code] = plain
    for code, f in fields.items():
        if "kMandarin" in f and in_code_pages(chr(code)):
            readings = f["kMandarin"]
            # A second kMandarin value is the reading preferred in Taiwan.
            full[code] = to_pinyin(readings[0])
            tw[code] = to_zhuyin(readings[-1])
        for key in ("kJapaneseKun", "kJapaneseOn"):
            kana = first_kana(f[key][0]) if key in f else None
            if kana:
                jp[code] = kana
                break
    for code in list(range(0x3041, 0x3097)) + list(range(0x30A1, 0x30FB)) + [0x30FC]:
        jp[code] = chr(code)
    for code in range(0xFF66, 0xFF9E):
        jp[code] = unicodedata.normalize("NFKC", chr(code))

    write_utf16("PinyinFull.txt", ",".join(full))
    write_utf16("PinyinTwFull.txt", ",".join(tw))
    write_utf16("Pinyinjp.txt", "".join(jp))

    enabled = [chr(c) for c in range(0x20, 0x7F)]
    enabled += big5_range(0xA140, 0xA3BF) + big5_range(0xA440, 0xC67E)
    write_utf16("EnabledChar.Txt", "".join(enabled))
    return 0


if __name__ == "__main__":
    sys.exit(main())
