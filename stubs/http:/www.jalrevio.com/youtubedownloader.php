#!/bin/sh
# Stand-in for the advert page that Go! opens in the browser. Mono looks a URL up as a program
# on PATH, and the start command puts stubs/ first there: this only records the page it stood in for.
echo "advert page stand-in: http://www.jalrevio.com/youtubedownloader.php" >&2
