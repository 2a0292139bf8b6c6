#!/usr/bin/python3
# Stand-in for the Windows font files that the font-embedded PDF names by default (msmincho.ttc,0 and msgothic.ttc,0):
# writes one-face TrueType collections of Debian's IPA Mincho / IPA Gothic into the user's fonts folder (~/.fonts).
# Needs Debian's python3-fonttools (run it with /usr/bin/python3).
import os
from fontTools.ttLib import TTFont, TTCollection

fonts = os.path.expanduser('~/.fonts')
for src, dst in (('ipafont-mincho/ipam.ttf', 'msmincho.ttc'), ('ipafont-gothic/ipag.ttf', 'msgothic.ttc')):
    if not os.path.exists(os.path.join(fonts, dst)):
        ttc = TTCollection()
        ttc.fonts = [TTFont('/usr/share/fonts/opentype/' + src)]
        ttc.save(os.path.join(fonts, dst))
