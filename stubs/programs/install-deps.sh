#!/bin/sh
# Installs the Debian programs the stand-ins of this folder hand on to.
apt-get update -qq && DEBIAN_FRONTEND=noninteractive apt-get install -y -qq tesseract-ocr tesseract-ocr-deu imagemagick \
  img2pdf ghostscript ffmpeg liblouis-bin libheif-examples enscript unzip xdg-utils alsa-utils
