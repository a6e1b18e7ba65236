// Placeholder for the 8bit.fx shader file. The engine stand-in does nothing with it.
