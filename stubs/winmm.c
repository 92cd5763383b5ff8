/* Stand-in for Windows' winmm.dll wave output and input (HeroControl WaveOut.vb and WaveIn.vb Declares), built as libwinmm.so,
   which Mono loads for "winmm.dll": this machine has no sound device, so it reports none and every
   other call fails with a nonzero error, which sends WaveOut's callers down their no-device path. */
int waveOutGetNumDevs(void) { return 0; }
int waveOutOpen(void) { return 1; }
int waveOutPrepareHeader(void) { return 1; }
int waveOutWrite(void) { return 1; }
int waveOutUnprepareHeader(void) { return 1; }
int waveOutClose(void) { return 1; }
int waveOutReset(void) { return 1; }
int waveOutPause(void) { return 1; }
int waveOutRestart(void) { return 1; }
int waveInGetNumDevs(void) { return 0; }
int waveInOpen(void) { return 1; }
int waveInPrepareHeader(void) { return 1; }
int waveInUnprepareHeader(void) { return 1; }
int waveInAddBuffer(void) { return 1; }
int waveInStart(void) { return 1; }
int waveInReset(void) { return 1; }
int waveInClose(void) { return 1; }
