namespace Raldevio.Universe { }
